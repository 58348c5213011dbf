' Holds one timetable entry for a teacher: keys for class, teacher and subject, a description, a
' calendar day and separate start and end time texts. The constructor normalises both time texts
' through UtilService.ListarHora, and DataInicio/DataTermo later join that text with the day to
' give full date-times.
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_

Namespace DALDTOs
Public Class DTOAgenda
    Public Property Pk_ProfessorAgenda As Integer
    Public Property Fk_Turma As Integer
    Public Property Fk_Professor As Integer
    Public Property Fk_Disciplina As Integer
    Public Property Descricao As String
    Public Property Data As Date

    Public Property HoraInicio As String
    Public Property HoraTermo As String

    Public Property Disciplina As String
    Public Property CreatedOn As Date
    Public Function DataInicio() As Date
        Dim ___DataInicio As Date = Data
        ' Builds text from Data's zero-padded day plus the time text and lets Date.TryParse read
        ' it under the current culture, so HoraInicio "08:30" yields that day at 08:30.
        Date.TryParse(Data.To_ddmmyyyy_ZeroPadded & " " & HoraInicio, ___DataInicio)
        Return ___DataInicio
    End Function

    Public Function DataTermo() As Date
        Dim ___DataTermo As Date = Data
        Date.TryParse(Data.To_ddmmyyyy_ZeroPadded & " " & HoraTermo, ___DataTermo)
        Return ___DataTermo
    End Function

    Public Sub New(pkProfessorAgenda As Integer, fkTurma As Integer, fkProfessor As Integer, fkDisciplina As Integer, descricao As String, data As Date, horaInicio As String, horaTermo As String, disciplina As String, createdOn As Date)
        Dim utilService As New UtilService

        Me.Pk_ProfessorAgenda = pkProfessorAgenda
        Me.Fk_Turma = fkTurma
        Me.Fk_Professor = fkProfessor
        Me.Fk_Disciplina = fkDisciplina
        Me.Descricao = descricao
        Me.Data = data
        ' Normalising here fixes the time text that DataInicio and DataTermo must later be able to
        ' parse.
        Me.HoraInicio = utilService.ListarHora(horaInicio)
        Me.HoraTermo = utilService.ListarHora(horaTermo)
        Me.Disciplina = disciplina
        Me.CreatedOn = createdOn
    End Sub


End Class
End Namespace
