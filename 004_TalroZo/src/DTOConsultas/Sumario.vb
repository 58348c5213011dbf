' Plain settable record of a numbered Sumario with date, text, professor and discipline. Its
' Recursos list stays Nothing until assigned.
Imports galnevex.Services

Namespace DTOConsultas
Public Class Sumario
    Property IdSumario As Integer
    Property Numero As Integer
    Property Data As Date
    Property Tempo As String
    Property Texto As String
    Property Professor As String
    Property IdDisciplina As Integer
    Property Disciplina As String
    Property Recursos As List(Of RecursoSumario)
End Class
End Namespace
