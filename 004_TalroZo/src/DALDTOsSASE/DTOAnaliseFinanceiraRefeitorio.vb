' Holds one row of canteen figures for a parent financial analysis, in three groups that share a
' pattern. The receipts group ends in Outras and Total, the Generos group ends in OutrasGeneros
' and TotalGeneros, and the RCN group ends in OutrasRCN; each 'other' amount is paired with its
' own description string. Two extra amounts labelled GestaoConc are auto-properties. All twenty
' values come through the single constructor and are then plain properties, and no total is
' computed from its group, so keeping Total and TotalGeneros in step is left to the caller.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraRefeitorio
    Private _PK_AnaliseFinanceiraRefeitorio As Integer
    Private _FK_AnaliseFinanceira As Integer
    ''' <summary>
    ''' Three separate descriptions, one per 'other' amount: _DescricaoOutras goes with _Outras,
    ''' _DescricaoOutrasGeneros with _OutrasGeneros and _DescricaoOutrasRCN with _OutrasRCN.
    ''' </summary>
    Private _DescricaoOutras As String
    Private _DescricaoOutrasGeneros As String
    Private _DescricaoOutrasRCN As String
    ''' <summary>
    ''' The receipt amounts from here through _Outras form the group whose figure is held in _Total;
    ''' _Total is stored, not summed.
    ''' </summary>
    Private _VendaSenhas As Double
    Private _VendaDiversos As Double
    Private _TaxasAdicionais As Double
    Private _VerbasAutarquias As Double
    Private _ReceitasPOPH As Double
    Private _Outras As Double
    Private _Total As Double
    Private _Generos As Double
    Private _OutrasGeneros As Double
    Private _TotalGeneros As Double
    ''' <summary>
    ''' The RCN group has no total field of its own, unlike the receipts and Generos groups.
    ''' </summary>
    Private _RCNAutarquias As Double
    Private _RCNPOPH As Double
    Private _OutrasRCN As Double

    ''' <summary>
    ''' Auto-properties outside the three groups; they have no explicit backing field, so the
    ''' constructor must reach them through Me.
    ''' </summary>
    Public Property VendaSenhasGestaoConc As Double
    Public Property TaxasAdicionaisGestaoConc As Double


    Public Property PK_AnaliseFinanceiraRefeitorio As Integer
        Get
            Return _PK_AnaliseFinanceiraRefeitorio
        End Get
        Set(ByVal value As Integer)
            _PK_AnaliseFinanceiraRefeitorio = value
        End Set
    End Property

    Public Property FK_AnaliseFinanceira As Integer
        Get
            Return _FK_AnaliseFinanceira
        End Get
        Set(ByVal value As Integer)
            _FK_AnaliseFinanceira = value
        End Set
    End Property

    Public Property DescricaoOutras As String
        Get
            Return _DescricaoOutras
        End Get
        Set(ByVal value As String)
            _DescricaoOutras = value
        End Set
    End Property


    Public Property DescricaoOutrasGeneros As String
        Get
            Return _DescricaoOutrasGeneros
        End Get
        Set(ByVal value As String)
            _DescricaoOutrasGeneros = value
        End Set
    End Property

    Public Property DescricaoOutrasRCN As String
        Get
            Return _DescricaoOutrasRCN
        End Get
        Set(ByVal value As String)
            _DescricaoOutrasRCN = value
        End Set
    End Property


    Public Property VendaSenhas As Double
        Get
            Return _VendaSenhas
        End Get
        Set(ByVal value As Double)
            _VendaSenhas = value
        End Set
    End Property

    Public Property VendaDiversos As Double
        Get
            Return _VendaDiversos
        End Get
        Set(ByVal value As Double)
            _VendaDiversos = value
        End Set
    End Property

    Public Property TaxasAdicionais As Double
        Get
            Return _TaxasAdicionais
        End Get
        Set(ByVal value As Double)
            _TaxasAdicionais = value
        End Set
    End Property

    Public Property VerbasAutarquias As Double
        Get
            Return _VerbasAutarquias
        End Get
        Set(ByVal value As Double)
            _VerbasAutarquias = value
        End Set
    End Property

    Public Property ReceitasPOPH As Double
        Get
            Return _ReceitasPOPH
        End Get
        Set(ByVal value As Double)
            _ReceitasPOPH = value
        End Set
    End Property

    Public Property Outras As Double
        Get
            Return _Outras
        End Get
        Set(ByVal value As Double)
            _Outras = value
        End Set
    End Property

    Public Property Total As Double
        Get
            Return _Total
        End Get
        Set(ByVal value As Double)
            _Total = value
        End Set
    End Property

    Public Property Generos As Double
        Get
            Return _Generos
        End Get
        Set(ByVal value As Double)
            _Generos = value
        End Set
    End Property

    Public Property OutrasGeneros As Double
        Get
            Return _OutrasGeneros
        End Get
        Set(ByVal value As Double)
            _OutrasGeneros = value
        End Set
    End Property

    Public Property TotalGeneros As Double
        Get
            Return _TotalGeneros
        End Get
        Set(ByVal value As Double)
            _TotalGeneros = value
        End Set
    End Property

    Public Property RCNAutarquias As Double
        Get
            Return _RCNAutarquias
        End Get
        Set(ByVal value As Double)
            _RCNAutarquias = value
        End Set
    End Property

    Public Property RCNPOPH As Double
        Get
            Return _RCNPOPH
        End Get
        Set(ByVal value As Double)
            _RCNPOPH = value
        End Set
    End Property

    Public Property OutrasRCN As Double
        Get
            Return _OutrasRCN
        End Get
        Set(ByVal value As Double)
            _OutrasRCN = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter order follows the field declarations and then appends the two GestaoConc amounts.
    ''' With fifteen Doubles in a row, a shifted argument still compiles, so positional callers must
    ''' match this sequence exactly.
    ''' </summary>
    Public Sub New(PK_AnaliseFinanceiraRefeitorio As Integer, FK_AnaliseFinanceira As Integer, DescricaoOutras As String, DescricaoOutrasGeneros As String, DescricaoOutrasRCN As String, VendaSenhas As Double, VendaDiversos As Double, TaxasAdicionais As Double, VerbasAutarquias As Double, ReceitasPOPH As Double, Outras As Double, Total As Double, Generos As Double, OutrasGeneros As Double, TotalGeneros As Double, RCNAutarquias As Double, RCNPOPH As Double, OutrasRCN As Double, VendaSenhasGestaoConc As Double, TaxasAdicionaisGestaoConc As Double)
        _PK_AnaliseFinanceiraRefeitorio = PK_AnaliseFinanceiraRefeitorio
        _FK_AnaliseFinanceira = FK_AnaliseFinanceira
        _DescricaoOutras = DescricaoOutras
        _DescricaoOutrasGeneros = DescricaoOutrasGeneros
        _DescricaoOutrasRCN = DescricaoOutrasRCN
        _VendaSenhas = VendaSenhas
        _VendaDiversos = VendaDiversos
        _TaxasAdicionais = TaxasAdicionais
        _VerbasAutarquias = VerbasAutarquias
        _ReceitasPOPH = ReceitasPOPH
        _Outras = Outras
        ' Total and TotalGeneros arrive as separate arguments; passing Generos 100 and
        ' OutrasGeneros 20 with TotalGeneros 0 stores 0 unchanged.
        _Total = Total
        _Generos = Generos
        _OutrasGeneros = OutrasGeneros
        _TotalGeneros = TotalGeneros
        _RCNAutarquias = RCNAutarquias
        _RCNPOPH = RCNPOPH
        _OutrasRCN = OutrasRCN

        ' Me. is required here. VB names are case-insensitive and the parameters share the
        ' properties' names, so without it each line would assign the parameter to itself and
        ' leave both amounts at 0.
        Me.VendaSenhasGestaoConc = VendaSenhasGestaoConc
        Me.TaxasAdicionaisGestaoConc = TaxasAdicionaisGestaoConc
    End Sub
End Class
End Namespace
