Namespace DALDTOsPESSOAL
''' <summary>
''' One bracket row of the income-tax table. The constructor is positional and several arguments are
''' Double, so swapping two of them still compiles.
''' </summary>
Public Class DTOTabelaIRT
    'Método: Construtor para criar objectos DTO a partir de Querys de resultados. 
    'Observações: Usar este construtor para criar DTOs a partir das Querys
    Public Sub New(PKTabelaIRT As Integer, Escalao As String, LimiteDe As Double, LimiteAte As Double, TipoParcela As String, ValorParcela As Double, Taxa As Double, TipoExcesso As String, ValorExcesso As Double)
        _PKTabelaIRT = PKTabelaIRT
        _Escalao = Escalao
        _LimiteDe = LimiteDe
        _LimiteAte = LimiteAte
        _TipoParcela = TipoParcela
        _ValorParcela = ValorParcela
        _Taxa = Taxa
        _TipoExcesso = TipoExcesso
        _ValorExcesso = ValorExcesso
    End Sub
    ''' <summary>
    ''' All properties stay publicly settable; the constructor only gives initial values.
    ''' </summary>
    Public Property _PKTabelaIRT As Integer
    Public Property _Escalao As String
    Public Property _LimiteDe As Double
    Public Property _LimiteAte As Double
    Public Property _TipoParcela As String
    Public Property _ValorParcela As Double
    Public Property _Taxa As Double
    Public Property _TipoExcesso As String
    Public Property _ValorExcesso As Double
End Class
End Namespace
