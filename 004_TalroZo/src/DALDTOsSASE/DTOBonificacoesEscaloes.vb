' Carries one row that links a bonificacao to an escalao and an ano, together with the ano's
' display name and a Double amount. The three foreign keys are plain integers. The class does not
' look them up or check that they match existing records, so zero or negative keys are kept
' unchanged.
Namespace DALDTOsSASE
Public Class DTOBonificacoesEscaloes
    Private _PK_BonificacaoEscalao As Integer
    Public Property PK_BonificacaoEscalao() As Integer
        Get
            Return _PK_BonificacaoEscalao
        End Get
        Set(Value As Integer)
            _PK_BonificacaoEscalao = Value
        End Set
    End Property

    Private _FK_Escalao As Integer
    Public Property FK_Escalao() As Integer
        Get
            Return _FK_Escalao
        End Get
        Set(Value As Integer)
            _FK_Escalao = Value
        End Set
    End Property

    Private _FK_Ano As Integer
    Public Property FK_Ano() As Integer
        Get
            Return _FK_Ano
        End Get
        Set(Value As Integer)
            _FK_Ano = Value
        End Set
    End Property

    Private _FK_Bonificacao As Integer
    Public Property FK_Bonificacao() As Integer
        Get
            Return _FK_Bonificacao
        End Get
        Set(Value As Integer)
            _FK_Bonificacao = Value
        End Set
    End Property

    Private _Nome_Ano As String
    Public Property Nome_Ano() As String
        Get
            Return _Nome_Ano
        End Get
        Set(Value As String)
            _Nome_Ano = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Double, so amounts such as 0.1 are held in binary floating point and may not add
    ''' up exactly when several rows are summed.
    ''' </summary>
    Private _Valor_Bonificacao As Double
    Public Property Valor_Bonificacao() As Double
        Get
            Return _Valor_Bonificacao
        End Get
        Set(Value As Double)
            _Valor_Bonificacao = Value
        End Set
    End Property

    ''' <summary>
    ''' FKEscalao, FKAno and FKBonificacao are three adjacent Integer parameters, so swapping two of
    ''' them still compiles and stores the keys in the wrong fields.
    ''' </summary>
    Public Sub New(PKBonificacaoEscalao As Integer, FKEscalao As Integer, FKAno As Integer, FKBonificacao As Integer, NomeAno As String, ValorBonificacao As Double)
        _PK_BonificacaoEscalao = PKBonificacaoEscalao
        _FK_Escalao = FKEscalao
        _FK_Ano = FKAno
        _FK_Bonificacao = FKBonificacao
        _Nome_Ano = NomeAno
        _Valor_Bonificacao = ValorBonificacao
    End Sub
End Class

End Namespace
