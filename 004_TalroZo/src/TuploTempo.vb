''' <summary>
''' A lesson period of a class for the timetable importers, fixed once built: the internal class id
''' (0 for the school-wide times), the period number and its start and end times ("" when unknown).
''' </summary>
Public Structure TuploTempo
    Public ReadOnly TurmaOut As Integer
    Public ReadOnly Tempo As Integer
    Public ReadOnly Inicio As String
    Public ReadOnly Fim As String
    Public Sub New(ByVal turmaOut As Integer, ByVal tempo As Integer, ByVal inicio As String, ByVal fim As String)
        Me.TurmaOut = turmaOut
        Me.Tempo = tempo
        Me.Inicio = inicio
        Me.Fim = fim
    End Sub
End Structure
