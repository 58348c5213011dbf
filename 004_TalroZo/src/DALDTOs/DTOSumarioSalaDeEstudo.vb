' Holds eleven values set together by the constructor and then exposed as read-write
' auto-properties with no checks. The times stay strings, while Data and DataGravacao are plain
' Date values.
Imports MilaLia.Core

Namespace DALDTOs
Public Class DTOSumarioSalaDeEstudo
    Public Property PK_SumarioSalaDeEstudo As Integer
    Public Property FK_DisciplinaSalaDeEstudo As Integer
    Public Property FK_SalaDeEstudo As Integer
    Public Property FK_ProfessorDisciplinasSalaDeEstudo As Integer
    Public Property Texto As String
    Public Property Disciplina As String
    Public Property Data As Date
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property DataGravacao As Date
    Public Property Obs As String

    ''' <summary>
    ''' Parameter order differs from property order: disciplina comes last, and fk_Professor fills
    ''' FK_ProfessorDisciplinasSalaDeEstudo. The texto, obs and disciplina parameters are all
    ''' String, so a misplaced argument still compiles.
    ''' </summary>
    Public Sub New(pk_SumarioSalaDeEstudo As Integer, fk_DisciplinaSalaDeEstudo As Integer, fk_SalaDeEstudo As Integer,
                   fk_Professor As Integer, texto As String, data As Date, horaInicio As String, horaTermo As String,
                   dataGravacao As Date, obs As String, disciplina As String)
        Me.PK_SumarioSalaDeEstudo = pk_SumarioSalaDeEstudo
        Me.FK_DisciplinaSalaDeEstudo = fk_DisciplinaSalaDeEstudo
        Me.FK_SalaDeEstudo = fk_SalaDeEstudo
        Me.FK_ProfessorDisciplinasSalaDeEstudo = fk_Professor
        Me.Texto = texto
        Me.Data = data
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.DataGravacao = dataGravacao
        Me.Obs = obs
        Me.Disciplina = disciplina
    End Sub

End Class

End Namespace
