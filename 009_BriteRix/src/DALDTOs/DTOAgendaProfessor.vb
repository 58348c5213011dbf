' Holds one agenda entry of a teacher: subject, teacher and class keys, a description, the day as
' a Date, start and end hours as text, and a creation date.
Namespace DALDTOs
Public Class DTOAgendaProfessor

    Public Property Disciplina() As String

    Public Property IDDisciplina() As Integer

    Public Property IDProfessor() As Integer

    Public Property Pk_ProfessorAgenda() As Integer

    Public Property Descricao() As String

    Public Property IDTurma() As Integer

    Public Property Dia() As Date

    Public Property HoraInicio() As String

    Public Property HoraTermo() As String

    Public Property CreatedOn() As Date


    Public Sub New(PkProfessorAgenda As Integer, NomeDisciplina As String, PKDisciplina As Integer, PKProfessor As Integer, descricao As String, idTurma As Integer, dia As Date, horaInicio As String, horaTermo As String, createdOn As Date)

        Me.Pk_ProfessorAgenda() = PkProfessorAgenda
        Me.Disciplina() = NomeDisciplina
        Me.IDDisciplina = PKDisciplina
        Me.IDProfessor() = PKProfessor
        ' Me. is needed because VB names are case-insensitive, so parameters such as idTurma, dia
        ' and descricao hide the properties they fill.
        Me.IDTurma() = idTurma
        Me.Dia() = dia
        Me.HoraInicio() = horaInicio
        Me.HoraTermo() = horaTermo
        Me.CreatedOn() = createdOn
        Me.Descricao = descricao
    End Sub

End Class
End Namespace
