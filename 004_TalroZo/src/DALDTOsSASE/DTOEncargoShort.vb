' Summary row for one charge or commitment: commitment number and date, requisition number, an RDF
' number, supplier name, total value including VAT, payment date and sub-sector. The constructor
' fills every field, and the properties allow later changes. Nothing is validated.
Namespace DALDTOsSASE
Public Class DTOEncargoShort
    Private _NumeroCompromisso As Integer
    ''' <summary>
    ''' Dates are kept as text, not Date. No parsing or format check happens here, so sorting or
    ''' comparing them follows string order, not calendar order.
    ''' </summary>
    Private _DataCompromisso As String
    Private _Numero_Requisicao As Integer
    Private _Numero_RDF As Integer
    Private _Nome_Fornecedor As String
    ''' <summary>
    ''' Double holds the amount, so cent values may carry binary rounding when summed.
    ''' </summary>
    Private _Valor_TotalComIva As Double
    Private _Data_Pagamento As String
    Private _SubSector As String


    Public Property DataCompromisso() As String
        Get
            Return _DataCompromisso
        End Get
        Set(ByVal value As String)
            _DataCompromisso = value
        End Set
    End Property
    Public Property NumeroCompromisso() As Integer
        Get
            Return _NumeroCompromisso
        End Get
        Set(ByVal value As Integer)
            _NumeroCompromisso = value
        End Set
    End Property

    Public Property Numero_Requisicao() As Integer
        Get
            Return _Numero_Requisicao
        End Get
        Set(ByVal value As Integer)
            _Numero_Requisicao = value
        End Set
    End Property

    Public Property Numero_RDF() As Integer
        Get
            Return _Numero_RDF
        End Get
        Set(ByVal value As Integer)
            _Numero_RDF = value
        End Set
    End Property

    Public Property Nome_Fornecedor() As String
        Get
            Return _Nome_Fornecedor
        End Get
        Set(ByVal value As String)
            _Nome_Fornecedor = value
        End Set
    End Property

    Public Property Valor_TotalComIva() As Double
        Get
            Return _Valor_TotalComIva
        End Get
        Set(ByVal value As Double)
            _Valor_TotalComIva = value
        End Set
    End Property

    Public Property Data_Pagamento() As String
        Get
            Return _Data_Pagamento
        End Get
        Set(ByVal value As String)
            _Data_Pagamento = value
        End Set
    End Property
    Public Property SubSector() As String
        Get
            Return _SubSector
        End Get
        Set(ByVal value As String)
            _SubSector = value
        End Set
    End Property
    ''' <summary>
    ''' Parameter order differs from field order. The requisition number, RDF number, supplier,
    ''' value and payment date come first, then the commitment number and date, then the sub-sector.
    ''' For example, New(10, 20, "X", 123.45, "", 5, "", "S") gives NumeroCompromisso 5 and
    ''' Numero_Requisicao 10. The two Integer pairs can be swapped without a compile error.
    ''' </summary>
    Public Sub New(ByVal NumeroRequisicao As Integer, ByVal NumeroRDF As Integer, ByVal NomeFornecedor As String, ByVal ValorTotalComIva As Double, ByVal DataPagamento As String, ByVal numeroDeComprisso As Integer, ByVal dataDeCompromisso As String, ByVal subsector As String)
        _Numero_Requisicao = NumeroRequisicao
        _Numero_RDF = NumeroRDF
        _Nome_Fornecedor = NomeFornecedor
        _Valor_TotalComIva = ValorTotalComIva
        _Data_Pagamento = DataPagamento
        _NumeroCompromisso = numeroDeComprisso
        _DataCompromisso = dataDeCompromisso
        _SubSector = subsector
    End Sub

End Class
End Namespace
