Namespace ImagensOrmModel

    ''' <summary>A request a guardian made through the consultation portal, its data kept as JSON.</summary>
    Public Class PedidosConsulta
        Inherits OrmBase

        Public Property EmailEE As String
        Public Property IdAluno As Integer
        Public Property FkMatricula As Integer
        Public Property Tipo As Integer
        Public Property Data As Date
        Public Property JsonData As String
    End Class

    ''' <summary>A student's marks, with the class and year averages, in one period of a school year, kept as JSON
    ''' for the consultation portal's evolution chart.</summary>
    Public Class EvolucaoAlunoConsulta
        <ServiceStack.DataAnnotations.PrimaryKey, ServiceStack.DataAnnotations.AutoIncrement>
        Public Property Id As Integer
        Public Property anoLetivo As Integer
        Public Property periodo As Integer
        Public Property idTurma As String
        Public Property numeroProcesso As String
        Public Property appItem As Integer
        Public Property dados As String
    End Class

End Namespace
