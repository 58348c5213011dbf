' Holds one escola's monthly leite figures for a report: the escola key and name, counts for leite
' recebido, adulterado, adulterado reposto and transferido, and the previous month's saldo. All
' counts are integers set by the constructor. No balance or total is computed here.
Namespace DALDTOsSASE
Public Class DTORecepcaoLeiteReportMensal
    Private _Fk_Escola As Integer
    Public Property Fk_Escola() As Integer
        Get
            Return _Fk_Escola
        End Get
        Set(Value As Integer)
            _Fk_Escola = Value
        End Set
    End Property

    ''' <summary>
    ''' The saldo is stored, not calculated. The class never adds LeiteRecebido or subtracts
    ''' LeiteTransferido to produce a new figure.
    ''' </summary>
    Private _SaldoMesAnterior As Integer
    Public Property SaldoMesAnterior() As Integer
        Get
            Return _SaldoMesAnterior
        End Get
        Set(Value As Integer)
            _SaldoMesAnterior = Value
        End Set
    End Property

    Private _LeiteTransferido As Integer
    Public Property LeiteTransferido() As Integer
        Get
            Return _LeiteTransferido
        End Get
        Set(Value As Integer)
            _LeiteTransferido = Value
        End Set
    End Property


    Private _NomeEscola As String
    Public Property NomeEscola() As String
        Get
            Return _NomeEscola
        End Get
        Set(Value As String)
            _NomeEscola = Value
        End Set
    End Property

    Private _LeiteRecebido As Integer
    Public Property LeiteRecebido() As Integer
        Get
            Return _LeiteRecebido
        End Get
        Set(Value As Integer)
            _LeiteRecebido = Value
        End Set
    End Property

    ''' <summary>
    ''' LeiteAdulterado and LeiteAdulteradoReposto are independent counts. A row with 5 reposto
    ''' against 3 adulterado is accepted unchanged.
    ''' </summary>
    Private _LeiteAdulterado As Integer
    Public Property LeiteAdulterado() As Integer
        Get
            Return _LeiteAdulterado
        End Get
        Set(Value As Integer)
            _LeiteAdulterado = Value
        End Set
    End Property

    Private _LeiteAdulteradoReposto As Integer
    Public Property LeiteAdulteradoReposto() As Integer
        Get
            Return _LeiteAdulteradoReposto
        End Get
        Set(Value As Integer)
            _LeiteAdulteradoReposto = Value
        End Set
    End Property

    ''' <summary>
    ''' Parameter order differs from declaration order: NomeEscola comes first, then five counts,
    ''' with Fk_Escola last. These six Integer parameters sit in a row, so a misordered call still
    ''' compiles.
    ''' </summary>
    Public Sub New(NomeEscola As String, LeiteRecebido As Integer, LeiteAdulterado As Integer, LeiteAdulteradoReposto As Integer, LeiteTransferido As Integer, SaldoMesAnterior As Integer, Fk_Escola As Integer)
        _NomeEscola = NomeEscola
        _LeiteRecebido = LeiteRecebido
        _LeiteAdulterado = LeiteAdulterado
        _LeiteAdulteradoReposto = LeiteAdulteradoReposto
        _LeiteTransferido = LeiteTransferido
        _SaldoMesAnterior = SaldoMesAnterior
        _Fk_Escola = Fk_Escola
    End Sub

End Class
End Namespace
