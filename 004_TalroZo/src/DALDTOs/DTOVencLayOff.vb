' Packages one record linked to a parent by _FKVencimento and to a person by _FkFuncionario. It
' holds a year and month, a day count, two totals and a list of DTOVencimentoFaltasDescontar
' items. It matches DTOVencAssistFamiliar member for member except for its own key, so changes
' made to one shape usually need mirroring in the other. No value is derived from another.
Namespace DALDTOs
Public Class DTOVencLayOFF
    Private __PKVencimentoLayOFF As Integer
    Private __FKVencimento As Integer
    Private __FkFuncionario As Integer
    Private __AnoVencimento As Integer
    Private __MesVencimento As Integer
    ''' <summary>
    ''' Double, so partial days such as 1.5 can be stored; nothing rejects negative values.
    ''' </summary>
    Private __DiasFalta As Double
    Private __ValorTotal As Double
    Private __ValorTotalR As Double
    ''' <summary>
    ''' Keeps the list reference passed in rather than a copy. Later changes the caller makes to
    ''' that list show up here, and Nothing is accepted.
    ''' </summary>
    Private __ListaFaltas As List(Of DTOVencimentoFaltasDescontar)

    Public Property _PKVencimentoLayOFF As Integer
        Get
            Return __PKVencimentoLayOFF
        End Get
        Set(value As Integer)
            __PKVencimentoLayOFF = value
        End Set
    End Property

    Public Property _FKVencimento As Integer
        Get
            Return __FKVencimento
        End Get
        Set(value As Integer)
            __FKVencimento = value
        End Set
    End Property

    ''' <summary>
    ''' Has no access modifier, which VB treats as Public for class members.
    ''' </summary>
    Property _FkFuncionario As Integer
        Get
            Return __FkFuncionario
        End Get
        Set(value As Integer)
            __FkFuncionario = value
        End Set
    End Property

    Public Property _AnoVencimento As Integer
        Get
            Return __AnoVencimento
        End Get
        Set(value As Integer)
            __AnoVencimento = value
        End Set
    End Property

    Public Property _MesVencimento As Integer
        Get
            Return __MesVencimento
        End Get
        Set(value As Integer)
            __MesVencimento = value
        End Set
    End Property

    Public Property _DiasFalta As Double
        Get
            Return __DiasFalta
        End Get
        Set(value As Double)
            __DiasFalta = value
        End Set
    End Property

    Public Property _ValorTotal As Double
        Get
            Return __ValorTotal
        End Get
        Set(value As Double)
            __ValorTotal = value
        End Set
    End Property

    Public Property _ValorTotalR As Double
        Get
            Return __ValorTotalR
        End Get
        Set(value As Double)
            __ValorTotalR = value
        End Set
    End Property

    Public Property _ListaFaltas As List(Of DTOVencimentoFaltasDescontar)
        Get
            Return __ListaFaltas
        End Get
        Set(value As List(Of DTOVencimentoFaltasDescontar))
            __ListaFaltas = value
        End Set
    End Property

    ''' <summary>
    ''' This is the only constructor, so all nine values must be supplied in this order, and each
    ''' one goes through its property setter.
    ''' </summary>
    Public Sub New(PKVencimentoLayOFF As Integer, FKVencimento As Integer, FkFuncionario As Integer, AnoVencimento As Integer, MesVencimento As Integer, DiasFalta As Double, ValorTotal As Double, ValorTotalR As Double, ListaFaltas As List(Of DTOVencimentoFaltasDescontar))
        _PKVencimentoLayOFF = PKVencimentoLayOFF
        _FKVencimento = FKVencimento
        _FkFuncionario = FkFuncionario
        _AnoVencimento = AnoVencimento
        _MesVencimento = MesVencimento
        _DiasFalta = DiasFalta
        _ValorTotal = ValorTotal
        _ValorTotalR = ValorTotalR
        _ListaFaltas = ListaFaltas
    End Sub

End Class
End Namespace
