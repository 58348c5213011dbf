' Plain property holder for one course record, with no logic.
Namespace EnsinoArtistico.DTO
Public Class Curso

    Public Property IdCurso As Integer
    Public Property CodInterno As Integer
    Public Property IdNivelEnsino As Integer
    Public Property Nome As String

End Class
End Namespace
