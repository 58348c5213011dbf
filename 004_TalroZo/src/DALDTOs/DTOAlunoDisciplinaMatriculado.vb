' Pairs a student id with a subject id; both stay zero until set.
Namespace DALDTOs
    Public Class DTOAlunoDisciplinaMatriculado
        Public Property IdAluno As Integer
        Public Property IdDisciplina As Integer
    End Class
End Namespace
