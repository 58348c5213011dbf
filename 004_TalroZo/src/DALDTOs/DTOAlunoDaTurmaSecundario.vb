' Plain holder for one student's keys, name and enrolment-line list, and nothing is validated.
Namespace DALDTOs
Public Class DTOAlunoDaTurmaSecundario
    Public Property pkAluno As Integer
    Public Property NProcesso As Integer
    Public Property PkMatricula As Integer
    Public Property Nome As String
    Public Property ListaLinhasMatricula As List(Of DTOLinhaMatriculaSecundario)

    Sub New(pkAluno As Integer, nProcesso As Integer, pkmatricula As Integer, nome As String, listaLinhasMatricula As List(Of DTOLinhaMatriculaSecundario))
        ' VB ignores case, so each parameter hides its same-named property; Me is what makes these
        ' lines write the properties.
        Me.pkAluno = pkAluno
        Me.NProcesso = nProcesso
        Me.PkMatricula = pkmatricula
        Me.Nome = nome
        Me.ListaLinhasMatricula = listaLinhasMatricula
    End Sub

End Class
End Namespace
