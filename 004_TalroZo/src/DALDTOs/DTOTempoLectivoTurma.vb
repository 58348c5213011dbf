' Describes one lesson period of a class: its key, the class key, the period number and its start
' and end times. The empty constructor leaves the integers at 0 and the times as Nothing for later
' filling through the properties, while the second constructor sets all five fields at once.
Namespace DALDTOs
Public Class DTOTempoLectivoTurma
    Private _PK_TempoLectivoTurma As Integer
    Private _FK_Turma As Integer
    Private _Tempo As Integer
    ''' <summary>
    ''' Times are kept as strings, so they are not parsed, and a start later than the end is not
    ''' detected.
    ''' </summary>
    Private _HoraInicio As String
    Private _HoraTermo As String

    Public Property PK_TempoLectivoTurma As Integer
        Get
            Return _PK_TempoLectivoTurma
        End Get
        Set(value As Integer)
            _PK_TempoLectivoTurma = value
        End Set
    End Property

    Public Property FK_Turma As Integer
        Get
            Return _FK_Turma
        End Get
        Set(value As Integer)
            _FK_Turma = value
        End Set
    End Property

    ''' <summary>
    ''' Period number within the class's timetable, kept as given with no range check.
    ''' </summary>
    Public Property Tempo As Integer
        Get
            Return _Tempo
        End Get
        Set(value As Integer)
            _Tempo = value
        End Set
    End Property

    Public Property HoraInicio As String
        Get
            Return _HoraInicio
        End Get
        Set(value As String)
            _HoraInicio = value
        End Set
    End Property

    Public Property HoraTermo As String
        Get
            Return _HoraTermo
        End Get
        Set(value As String)
            _HoraTermo = value
        End Set
    End Property

    ''' <summary>
    ''' Needed by code that creates the object first and sets the properties afterwards; until then
    ''' PK_TempoLectivoTurma, FK_Turma and Tempo read 0.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the backing fields directly; nothing is validated, so empty or Nothing times are
    ''' accepted as they are.
    ''' </summary>
    Public Sub New(pkTempoLectivoTurma As Integer, fkTurma As Integer, tempo As Integer, horainicio As String, horatermo As String)
        Me._PK_TempoLectivoTurma = pkTempoLectivoTurma
        Me._FK_Turma = fkTurma
        Me._Tempo = tempo
        Me._HoraInicio = horainicio
        Me._HoraTermo = horatermo
    End Sub

End Class
End Namespace
