' Packages the figures for one record linked to a parent by _FKVencimento: a year, a month, a day
' count, two totals and a list of DTOVencimentoFaltasDescontar items. All nine values arrive
' together through the single constructor, and the properties then allow each one to be replaced.
' Nothing is computed or validated, so _ValorTotal and _ValorTotalR stay whatever the caller
' passed.
Namespace DALDTOs
Public Class DTOVencAssistFamiliar
    Private __PKVencimentoAssitFamiliar As Integer
    Private __FKVencimento As Integer
    Private __FkFuncionario As Integer
    Private __AnoVencimento As Integer
    Private __MesVencimento As Integer
    ''' <summary>
    ''' Double rather than Integer, so fractional values such as 0.5 can be held.
    ''' </summary>
    Private __DiasFalta As Double
    Private __ValorTotal As Double
    Private __ValorTotalR As Double
    ''' <summary>
    ''' Stores the reference it is given, so the caller and this object share one list. Items added
    ''' from either side are seen by both, and passing Nothing leaves the property Nothing.
    ''' </summary>
    Private __ListaFaltas As List(Of DTOVencimentoFaltasDescontar)

    Public Property _PKVencimentoAssitFamiliar As Integer
        Get
            Return __PKVencimentoAssitFamiliar
        End Get
        Set(value As Integer)
            __PKVencimentoAssitFamiliar = value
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
    ''' A property in a VB class with no access modifier is Public, so this one is as reachable as
    ''' the others.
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
    ''' There is no parameterless overload, so every instance needs all nine arguments in this
    ''' order. Assigning through the properties means any setter logic also runs here.
    ''' </summary>
    Public Sub New(PKVencimentoAssitFamiliar As Integer, FKVencimento As Integer, FkFuncionario As Integer, AnoVencimento As Integer, MesVencimento As Integer, DiasFalta As Double, ValorTotal As Double, ValorTotalR As Double, ListaFaltas As List(Of DTOVencimentoFaltasDescontar))
        _PKVencimentoAssitFamiliar = PKVencimentoAssitFamiliar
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
