' Holds one subject from a student's enrolment, with its situation, grade description, category
' and year-transition flags, all filled through the constructor.
Namespace DALDTOs
Public Class DTODisciplinasMatriculaAlunoParaHabilitacao

    ''' <summary>
    ''' The constructor does not take this value, so it stays 0 until a caller assigns it.
    ''' </summary>
    Public Property FK_Nota3P As Integer
    Public Property FK_Disciplina As Integer
    Public Property Disciplina As String
    Public Property FK_Situacao As Integer
    ''' <summary>
    ''' These two properties have no access modifier but are still Public, which is the default for
    ''' properties in a class.
    ''' </summary>
    Property Nota3P_Descricao As String
    Property TransitaDeAno As Boolean
    Public Property Categoria As String
    Public Property HaNoutroAno As Boolean

    Public Sub New(fkDisciplina As Integer, _
                   nomeDisciplina As String, _
                   fkSituacao As Integer, _
                   nota3PDescricao As String, _
                   transitaAno As Boolean, _
                   categoria As String, _
                   hanoutroano As Boolean)

        Me.FK_Disciplina = fkDisciplina
        Me.Disciplina = nomeDisciplina
        Me.FK_Situacao = fkSituacao
        Me.Nota3P_Descricao = nota3PDescricao
        Me.TransitaDeAno = transitaAno
        Me.Categoria = categoria
        Me.HaNoutroAno = hanoutroano

    End Sub

End Class
End Namespace
