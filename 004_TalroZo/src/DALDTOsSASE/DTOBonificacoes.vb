' Holds one bonificacao record as five plain values: an integer key, an integer type code, a
' Boolean flag, a description and an integer order. Values are set all at once through the
' constructor or one at a time through the properties. Nothing is validated or derived, and no
' state is shared between instances.
Namespace DALDTOsSASE
Public Class DTOBonificacoes
    Private _PK_Bonificacao As Integer
    Public Property PK_Bonificacao() As Integer
        Get
            Return _PK_Bonificacao
        End Get
        Set(Value As Integer)
            _PK_Bonificacao = Value
        End Set
    End Property

    Private _Tipo_Bonificacao As Integer
    Public Property Tipo_Bonificacao() As Integer
        Get
            Return _Tipo_Bonificacao
        End Get
        Set(Value As Integer)
            _Tipo_Bonificacao = Value
        End Set
    End Property

    Private _Valor_Percentagem As Boolean
    Public Property Valor_Percentagem As Boolean
        Get
            Return _Valor_Percentagem
        End Get
        Set(value As Boolean)
            _Valor_Percentagem = value
        End Set
    End Property

    Private _Descricao_Bonificacao As String
    Public Property Descricao_Bonificacao() As String
        Get
            Return _Descricao_Bonificacao
        End Get
        Set(Value As String)
            _Descricao_Bonificacao = Value
        End Set
    End Property

    Private _Ordem_Bonificacao As Integer
    Public Property Ordem_Bonificacao() As Integer
        Get
            Return _Ordem_Bonificacao
        End Get
        Set(Value As Integer)
            _Ordem_Bonificacao = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the only constructor, so there is no parameterless form and every caller must supply
    ''' all five values positionally. A Nothing description is stored as given.
    ''' </summary>
    Public Sub New(PKBonificacao As Integer, TipoBonificacao As Integer, ValorPercentagem As Boolean, DescricaoBonificacao As String, OrdemBonificacao As Integer)
        _PK_Bonificacao = PKBonificacao
        _Tipo_Bonificacao = TipoBonificacao
        _Valor_Percentagem = ValorPercentagem
        _Descricao_Bonificacao = DescricaoBonificacao
        _Ordem_Bonificacao = OrdemBonificacao
    End Sub
End Class

End Namespace
