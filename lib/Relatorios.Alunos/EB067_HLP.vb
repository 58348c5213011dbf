Namespace EB067_HLP
    ''' <summary>
    ''' The timetable of a class: its teaching, year, class, class director, lines and subjects
    ''' with their teachers.
    ''' </summary>
    Public Class Formula
        Public Property Ensino As String
        Public Property AnoLetivo As String
        Public Property AnoEscolar As String
        Public Property Turma As String
        Public Property DiretorTurma As String
        Public Property ComFinanciamento As Boolean
        Public Property NovaVersaoHorario As Boolean
        Public Property Horario As List(Of Relatorios.Common.SubHorario.DiaHorario)
        Public Property ProfessoresDisciplinas As List(Of Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor)
    End Class
End Namespace
