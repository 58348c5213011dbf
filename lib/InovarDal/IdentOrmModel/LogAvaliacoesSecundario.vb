Imports ServiceStack.DataAnnotations

Namespace IdentOrmModel

    ''' <summary>An entry of the log of secondary-school grade changes (basic-education database): its kind and its JSON.</summary>
    Public Class LogAvaliacoesSecundario
        Inherits OrmBase

        Public Property TipoLog As String
        Public Property LogValue As String
    End Class

End Namespace
