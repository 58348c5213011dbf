' Plain property bag for one student enrolled in one subject and class, with the teacher's name,
' regime, age, status and the ase and nee fields, all filled by setters after the empty
' constructor.
Namespace DALDTOs
Public Class DTOAlunosDisciplina
    Public Property NumeroProcesso As Integer

    Public Property NOME As String

    Public Property PKAluno As Integer

    Public Property PK_Turma As Integer

    Public Property PK_Disciplina As Integer

    Public Property Disciplina As String

    Public Property AnoNaTurmaDaDisciplina As String

    Public Property Turma As String

    Public Property grau As String

    Public Property NomeProfessor As String

    Public Property regime As String

    Public Property ase As String

    Public Property nee As String

    Public Property idade As Integer

    Public Property situacao As String


    Public Sub New()

    End Sub

End Class
End Namespace
