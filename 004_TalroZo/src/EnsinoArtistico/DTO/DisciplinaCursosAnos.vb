' Links one subject id to course and year id lists, which start as Nothing.
Namespace EnsinoArtistico.DTO
Public Class DisciplinaCursosAnos

    Public Property IdDisciplina As Integer
    Public Property IdsCursos As List(Of Integer)
    Public Property IdsAnos As List(Of Integer)

End Class

End Namespace
