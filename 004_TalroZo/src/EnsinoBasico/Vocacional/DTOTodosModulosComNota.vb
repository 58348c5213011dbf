' Plain data holder with five settable properties and no behaviour.
Namespace EnsinoBasico.Vocacional
Public Class DTOTodosModulosComNota
    Public Property Disciplina As String
    Public Property NumeroModulo As String
    Public Property DescricaoModulo As String
    Public Property Nota As Integer
    ''' <summary>
    ''' Nullable, so a row may have no date.
    ''' </summary>
    Public Property Data As Date?

End Class
End Namespace
