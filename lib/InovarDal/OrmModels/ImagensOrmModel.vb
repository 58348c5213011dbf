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

    ''' <summary>An attachment of a sent e-mail: its name and the stored file (FK_FileRelation, FileManagerService's id), or,
    ''' for older ones, the shared attachment row (FK_EmailEnviadoAnexo) of EmailEnviadoAnexosComuns.</summary>
    <ServiceStack.DataAnnotations.Alias("EmailEnviadoAnexoPorEmail")>
    Public Class EmailEnviadoAnexoPorEmail
        <ServiceStack.DataAnnotations.PrimaryKey, ServiceStack.DataAnnotations.AutoIncrement, ServiceStack.DataAnnotations.Alias("Pk_EmailEnviadoAnexoPorEmail")>
        Public Property Id As Integer
        Public Property FK_EmailEnviado As Integer
        Public Property FK_EmailEnviadoAnexo As Integer
        Public Property NomeAnexo As String
        Public Property FK_FileRelation As Integer?
    End Class

End Namespace
