' Holds one calendar date together with the list of scheduled entries for that date. Each entry
' carries keys for the discipline, the schedule-date record, the shift offering and the room, plus
' the discipline and room abbreviations. The date object works out on every read whether it is a
' day without classes, by calling a utility service with the stored date. Entries get all six
' values from one constructor and can be changed afterwards.
Namespace DALDTOs

Public Class DtoHorarioDatasCaderneta

    Private _Data As DateTime
    ''' <summary>
    ''' Starts as an empty list, so callers can Add entries straight away. The setter replaces the
    ''' list as a whole and will also accept Nothing.
    ''' </summary>
    Private _DetalhesHorario As New List(Of DTOHorarioDatasDetalhesCaderneta)

    Public Property Data() As DateTime
        Get
            Return _Data
        End Get
        Set(ByVal value As DateTime)
            _Data = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is cached: each read creates a new UtilService and returns DiaFeriado for the
    ''' current _Data. If Data was never set, the default DateTime value is passed.
    ''' </summary>
    Public ReadOnly Property naoHaAulas() As Boolean
        Get
            Dim util As New GLOBAL_.UtilService
            Return util.DiaFeriado(_Data)
        End Get
    End Property


    Public Property DetalhesHorario() As List(Of DTOHorarioDatasDetalhesCaderneta)
        Get
            Return _DetalhesHorario
        End Get
        Set(ByVal value As List(Of DTOHorarioDatasDetalhesCaderneta))
            _DetalhesHorario = value
        End Set
    End Property
End Class

Public Class DTOHorarioDatasDetalhesCaderneta

    Private _Fk_disciplina As Integer
    Public Property Fk_disciplina() As Integer
        Get
            Return _Fk_disciplina
        End Get
        Set(ByVal value As Integer)
            _Fk_disciplina = value
        End Set
    End Property


    Private _PK_HorarioDatas As Integer
    Public Property PK_HorarioDatas() As Integer
        Get
            Return _PK_HorarioDatas
        End Get
        Set(ByVal value As Integer)
            _PK_HorarioDatas = value
        End Set
    End Property

    Private _Fk_OfertaTurno As Integer
    Public Property Fk_OfertaTurno() As Integer
        Get
            Return _Fk_OfertaTurno
        End Get
        Set(ByVal value As Integer)
            _Fk_OfertaTurno = value
        End Set
    End Property

    Private _SiglaDisciplina As String
    Public Property SiglaDisciplina() As String
        Get
            Return _SiglaDisciplina
        End Get
        Set(ByVal value As String)
            _SiglaDisciplina = value
        End Set
    End Property

    Private _FK_Sala As Integer
    Public Property FK_Sala() As Integer
        Get
            Return _FK_Sala
        End Get
        Set(ByVal value As Integer)
            _FK_Sala = value
        End Set
    End Property

    Private _AbreviaturaSala As String
    Public Property AbreviaturaSala() As String
        Get
            Return _AbreviaturaSala
        End Get
        Set(ByVal value As String)
            _AbreviaturaSala = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter order differs from the property order, and fkDisciplina comes last. Several
    ''' parameters are Integer, so arguments passed in the wrong positions still compile.
    ''' </summary>
    Public Sub New(ByVal pkHorarioDatas As Integer, ByVal fkOfertaTurno As Integer, ByVal siglaDisciplina As String, ByVal fkSala As Integer, ByVal abreviaturaSala As String, ByVal fkDisciplina As Integer)
        _PK_HorarioDatas = pkHorarioDatas
        _Fk_OfertaTurno = fkOfertaTurno
        _SiglaDisciplina = siglaDisciplina
        _FK_Sala = fkSala
        _AbreviaturaSala = abreviaturaSala
        _Fk_disciplina = fkDisciplina
    End Sub
End Class
End Namespace
