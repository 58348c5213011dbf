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

End Namespace
