' Holds one member of a candidatura's household: a key, a parentesco key, a name, four Double
' amounts and an irmao process number. All values come through the constructor and can be changed
' later through the properties. Nothing is summed or cross-checked here.
Namespace DALDTOsSASE
Public Class DTOCandidaturaAgregado
    Private _PK_CandidaturaAgregado As Integer
    Public Property PK_CandidaturaAgregado() As Integer
        Get
            Return _PK_CandidaturaAgregado
        End Get
        Set(Value As Integer)
            _PK_CandidaturaAgregado = Value
        End Set
    End Property

    Private _FK_Parentesco As Integer
    Public Property FK_Parentesco() As Integer
        Get
            Return _FK_Parentesco
        End Get
        Set(Value As Integer)
            _FK_Parentesco = Value
        End Set
    End Property

    Private _Nome_Agregado As String
    Public Property Nome_Agregado() As String
        Get
            Return _Nome_Agregado
        End Get
        Set(Value As String)
            _Nome_Agregado = Value
        End Set
    End Property

    ''' <summary>
    ''' The four amounts from here to Colecta_Liquida are independent Doubles. None is computed from
    ''' the others, and negative values are stored as given.
    ''' </summary>
    Private _RendAnual_SujeitoIRS As Double
    Public Property RendAnual_SujeitoIRS() As Double
        Get
            Return _RendAnual_SujeitoIRS
        End Get
        Set(Value As Double)
            _RendAnual_SujeitoIRS = Value
        End Set
    End Property

    Private _RendAnual_NSujeitoIRS As Double
    Public Property RendAnual_NSujeitoIRS() As Double
        Get
            Return _RendAnual_NSujeitoIRS
        End Get
        Set(Value As Double)
            _RendAnual_NSujeitoIRS = Value
        End Set
    End Property

    Private _Deducoes_Colecta As Double
    Public Property Deducoes_Colecta() As Double
        Get
            Return _Deducoes_Colecta
        End Get
        Set(Value As Double)
            _Deducoes_Colecta = Value
        End Set
    End Property

    Private _Colecta_Liquida As Double
    Public Property Colecta_Liquida() As Double
        Get
            Return _Colecta_Liquida
        End Get
        Set(Value As Double)
            _Colecta_Liquida = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other members, this is a public auto-property whose name starts with an
    ''' underscore, so callers access it as _NumeroProcessoIrmao.
    ''' </summary>
    Public Property _NumeroProcessoIrmao As Integer

    ''' <summary>
    ''' RendAnualSujeitoIRS, RendAnualNSujeitoIRS, DeducoesColecta and ColectaLiquida are four
    ''' adjacent Double parameters. Swapping two of them compiles and stores the amounts in the
    ''' wrong fields.
    ''' </summary>
    Public Sub New(PKCandidaturaAgregado As Integer, FKParentesco As Integer, NomeAgregado As String, RendAnualSujeitoIRS As Double, RendAnualNSujeitoIRS As Double, DeducoesColecta As Double, ColectaLiquida As Double, NumeroProcessoIrmao As Integer)
        _PK_CandidaturaAgregado = PKCandidaturaAgregado
        _FK_Parentesco = FKParentesco
        _Nome_Agregado = NomeAgregado
        _RendAnual_SujeitoIRS = RendAnualSujeitoIRS
        _RendAnual_NSujeitoIRS = RendAnualNSujeitoIRS
        _Deducoes_Colecta = DeducoesColecta
        _Colecta_Liquida = ColectaLiquida
        _NumeroProcessoIrmao = NumeroProcessoIrmao
    End Sub

End Class
End Namespace
