' Holds four integer keys as plain settable properties; PK_Curso shares its name and type with
' DTOCurso's key.
Namespace Importacao.MatriculaElectronica
Public Class DTOTurmas

    Public Property PK_Turma As Integer
    Public Property PK_Curso As Integer
    Public Property PK_Ano As Integer
    Public Property Pk_Escola As Integer
End Class
End Namespace
