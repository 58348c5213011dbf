Namespace DALDTOs
''' <summary>
''' A student who sits the secondary exams: the enrolment (0 for an external student) and the
''' sigla of the scientific-humanistic course (CT, CS, LH, AV; empty for another course).
''' </summary>
Public Class DTOAlunoParaExame

    Public Property PK_Aluno As Integer
    Public Property NumeroProcesso As String
    Public Property Nome As String
    Public Property PK_Matricula As Integer
    Public Property SiglaCurso As String

    Public Sub New(ByVal pkAluno As Integer, ByVal numeroProcesso As String, ByVal nome As String, ByVal pkMatricula As Integer, ByVal siglaCurso As String)
        Me.PK_Aluno = pkAluno
        Me.NumeroProcesso = numeroProcesso
        Me.Nome = nome
        Me.PK_Matricula = pkMatricula
        Me.SiglaCurso = siglaCurso
    End Sub
End Class
End Namespace
