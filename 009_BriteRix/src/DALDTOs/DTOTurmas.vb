Namespace DALDTOs
    ''' <summary>
    ''' A class of the vocational school: its year and name, course, class and course directors, when the
    ''' class director receives, its school year, and a last key (the school of the group, or the
    ''' enrolment when a student's classes are listed).
    ''' </summary>
    Partial Public Class DTOTurmas

        Public Property PK_Turma As Integer
        Public Property Ano_Turma As String
        Public Property Nome_Turma As String
        Public Property Nome_Curso As String
        Public Property FK_ProfessorDirectorTurma As Integer
        Public Property FK_ProfessorDirectorCurso As Integer
        Public Property DiaSemanaAtendeDT As Integer
        Public Property TempoLectivoAtendeDT As Integer
        Public Property AnoLectivo As Integer
        Public Property FK_EscolaAgrupamento As Integer

        Public Sub New(ByVal PK_Turma As Integer, ByVal Ano_Turma As String, ByVal Nome_Turma As String, ByVal Nome_Curso As String, ByVal FK_ProfessorDirectorTurma As Integer, ByVal FK_ProfessorDirectorCurso As Integer, ByVal DiaSemanaAtendeDT As Integer, ByVal TempoLectivoAtendeDT As Integer, ByVal AnoLectivo As Integer, ByVal FK_EscolaAgrupamento As Integer)
            Me.PK_Turma = PK_Turma
            Me.Ano_Turma = Ano_Turma
            Me.Nome_Turma = Nome_Turma
            Me.Nome_Curso = Nome_Curso
            Me.FK_ProfessorDirectorTurma = FK_ProfessorDirectorTurma
            Me.FK_ProfessorDirectorCurso = FK_ProfessorDirectorCurso
            Me.DiaSemanaAtendeDT = DiaSemanaAtendeDT
            Me.TempoLectivoAtendeDT = TempoLectivoAtendeDT
            Me.AnoLectivo = AnoLectivo
            Me.FK_EscolaAgrupamento = FK_EscolaAgrupamento
        End Sub

    End Class
End Namespace
