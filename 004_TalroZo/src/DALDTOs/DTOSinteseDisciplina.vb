' Carries one subject's grade and summary text with the subject key; the constructor needs Me
' because each parameter differs from its property only by case.
Namespace DALDTOs
Public Class DTOSinteseDisciplina

    Public Property Disciplina As String
    Public Property Nota As String
    Public Property Sintese As String
    Public Property PK_Disciplina As Integer

    Public Sub New(disciplina As String, nota As String, sintese As String, pkDisciplina As Integer)
        Me.Disciplina = disciplina
        Me.Nota = nota
        Me.Sintese = sintese
        Me.PK_Disciplina = pkDisciplina
    End Sub

End Class

End Namespace
