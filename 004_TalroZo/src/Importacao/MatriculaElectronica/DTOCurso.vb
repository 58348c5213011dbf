' Carries a PK_Curso integer key and a NomeCurso string as plain settable properties, with no
' logic.
Namespace Importacao.MatriculaElectronica
Public Class DTOCurso
    Public Property PK_Curso As Integer
    Public Property NomeCurso As String


End Class
End Namespace
