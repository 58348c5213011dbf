' Describes one planned day of a monthly goal plan for a class: its own id and the monthly plan's
' id, a Boolean state, the calendar date, a day number and a month number. It also offers a helper
' that tests the date's month against a given value.
Namespace DALDTOs
Public Class DtoDiasPlanificacaoSemanalMetas

#Region "Properties"

    Private _idDiasPlanificacaoSemanal As Integer
    Public Property IdDiasPlanificacaoSemanal As Integer
        Get
            Return _idDiasPlanificacaoSemanal
        End Get
        Set(value As Integer)
            _idDiasPlanificacaoSemanal = value
        End Set
    End Property
    Private _idPalnificacaoMensal As Integer
    Public Property IdPlanificacaoMensal As Integer
        Get
            Return _idPalnificacaoMensal
        End Get
        Set(value As Integer)
            _idPalnificacaoMensal = value
        End Set
    End Property

    Private _estado As Boolean
    Public Property Estado() As Boolean
        Get
            Return _estado
        End Get
        Set(value As Boolean)
            _estado = value
        End Set
    End Property
    Private _diaMes As Date
    Public Property DiaMes() As Date
        Get
            Return _diaMes
        End Get
        Set(value As Date)
            _diaMes = value
        End Set
    End Property
    ''' <summary>
    ''' DiaInteiro and Mes are stored apart from DiaMes and never checked against it, so they can
    ''' disagree with the date's own day and month.
    ''' </summary>
    Private _diaInteiro As Integer
    Public Property DiaInteiro() As Integer
        Get
            Return _diaInteiro
        End Get
        Set(value As Integer)
            _diaInteiro = value
        End Set
    End Property
    Private _Mes As Integer
    Public Property Mes() As Integer
        Get
            Return _Mes
        End Get
        Set(value As Integer)
            _Mes = value
        End Set
    End Property
    Private _idTurma As Integer
    Public Property IDTurma() As Integer
        Get
            Return _idTurma
        End Get
        Set(value As Integer)
            _idTurma = value
        End Set
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' The constructor writes the backing fields directly, so any logic later added to the property
    ''' setters would not run during construction.
    ''' </summary>
    Public Sub New(idDiasPlanificacaoDiaMetas As Integer, idPlanificacaoMensalMetas As Integer, estado As Boolean, diaMes As Date, diaInteiro As Integer, mes As Integer, idTurma As Integer)
        Me._idDiasPlanificacaoSemanal = idDiasPlanificacaoDiaMetas
        Me._diaMes = diaMes
        Me._idPalnificacaoMensal = idPlanificacaoMensalMetas
        Me._estado = estado
        Me._diaInteiro = diaInteiro
        Me._Mes = mes
        Me._idTurma = idTurma
    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' The month is read from DiaMes, not from the Mes field. For a DiaMes of 14 March,
    ''' IsDayInMonth(3) is True whatever Mes holds. An unset DiaMes is Date's default, which falls
    ''' in January, so IsDayInMonth(1) returns True for it.
    ''' </summary>
    Public Function IsDayInMonth(mes As Integer) As Boolean
        Return DiaMes.Month = mes
    End Function

#End Region

End Class
End Namespace
