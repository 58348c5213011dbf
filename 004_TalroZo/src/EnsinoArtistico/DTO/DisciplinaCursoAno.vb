' Flat record linking one subject to one course, year and class, plus an offer id.
Namespace EnsinoArtistico.DTO
Public Class DisciplinaCursoAno

    Public Property IdDisciplina As Integer
    Public Property IdCurso As Integer
    Public Property IdAno As Integer
    Public Property IdTurma As Integer
    Public Property Curso As String

    Public Property IdOfertaTurno As Integer

End Class

End Namespace
