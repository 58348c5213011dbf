' Links one subject key to one enrolment key, set through the constructor and writable afterwards.
Namespace DALDTOs
Public Class DTOMatriculaDisciplina

    Public Property PK_Disciplina As Integer
    Public Property PK_Matricula As Integer

    Public Sub New(ByVal pkdisciplina As Integer, ByVal pkmatricula As Integer)
        Me.PK_Disciplina = pkdisciplina
        Me.PK_Matricula = pkmatricula
    End Sub
End Class
End Namespace
