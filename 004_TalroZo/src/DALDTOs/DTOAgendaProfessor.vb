' Carries one row of a teacher's schedule: lesson period text, subject name, a selection flag,
' subject and teacher keys, the agenda key, an activity label and start and end times.
Namespace DALDTOs
Public Class DTOAgendaProfessor
    Public Property Tempo As String
    Public Property Disciplina As String
    Public Property Usar As Boolean
    Public Property IDDiscip As Integer
    Public Property IDProfessor As Integer
    Public Property Pk_ProfessorAgenda As Integer
    Public Property ActividadeHorario As String
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    ''' <summary>
    ''' Neither constructor sets this flag, so it stays False until a caller assigns it.
    ''' </summary>
    Public Property Agenda As Boolean = False

    Public Sub New(TempoLectivo As String, NomeDisciplina As String, Assinalar As Boolean, PKDisciplina As Integer, PKProfessor As Integer, PkProfessorAgenda As Integer, actividadeHorario As String, horaInicio As String, horaTermo As String)
        Tempo = TempoLectivo
        Disciplina = NomeDisciplina
        Usar = Assinalar
        IDDiscip = PKDisciplina
        IDProfessor = PKProfessor
        Pk_ProfessorAgenda = PkProfessorAgenda
        Me.ActividadeHorario = actividadeHorario
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo

    End Sub
    ''' <summary>
    ''' Leaves every property at its default (Nothing, 0 or False) so callers can fill them one by
    ''' one.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
