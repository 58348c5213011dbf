Namespace DALDTOs
''' <summary>
''' The students of a teacher's subject in a school year, with the shift offers and the classes (one entry per
''' student row) they were found in; the lists start empty.
''' </summary>
Public Class DTOAlunosOfertaTurnoTurmas
    Public Property lAlunos As New List(Of DTOAlunoDaTurmaEDisciplina)
    Public Property lTurmas As New List(Of Integer)
    Public Property lOfertasTurno As New List(Of Integer)
End Class
End Namespace
