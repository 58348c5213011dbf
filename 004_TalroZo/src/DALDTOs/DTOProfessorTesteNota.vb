' Holds one student's grade in a teacher's evaluation, linked to the evaluation by
' FK_ProfessorTeste. It also carries the student's name, process number, number and a status date,
' so a grade list can be shown without further lookups.
Namespace DALDTOs
    Public Class DTOProfessorTesteNota
        Public Property PK_ProfessorTesteNota As Integer
        Public Property FK_ProfessorTeste As Integer
        Public Property FK_Aluno As Integer
        ''' <summary>
        ''' The grade is kept as text exactly as given and is never parsed here.
        ''' </summary>
        Public Property Nota As String
        Public Property Nome As String
        Public Property Processo As Integer
        Public Property Numero As Integer
        Public Property DataSituacao As Date


        ''' <summary>
        ''' Arguments are stored in the same order as the properties, with no checks or conversion.
        ''' </summary>
        Public Sub New(_pkProfessorTesteNota As Integer, _fkProfessorTeste As Integer, _fkAluno As Integer, _nota As String, _nome As String, _processo As Integer, _numero As Integer, dataSituacao As Date)
            Me.PK_ProfessorTesteNota = _pkProfessorTesteNota
            Me.FK_ProfessorTeste = _fkProfessorTeste
            Me.FK_Aluno = _fkAluno
            Me.Nota = _nota
            Me.Nome = _nome
            Me.Processo = _processo
            Me.Numero = _numero
            Me.DataSituacao = dataSituacao
        End Sub
    End Class
End Namespace
