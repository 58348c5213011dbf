' Holds one person's row keyed by _FKVencimento, with its FF and Atividade codes, two Double
' amounts and a type string for the _ValorEntidadePatronal amount. The constructor stores its nine
' arguments in declaration order without checking or deriving any value.
Namespace DALDTOsPESSOAL
Public Class DTOVencimentosMudaFF
    Public Property _FKVencimento As Integer
    Public Property _FKPessoal As Integer
    Public Property _Processo As Integer
    Public Property _Nome As String
    Public Property _FF As Integer
    Public Property _Atividade As Integer
    ''' <summary>
    ''' Both amounts are Doubles kept exactly as passed; nothing here relates one to the other.
    ''' </summary>
    Public Property _ValorIliquido As Double
    Public Property _ValorEntidadePatronal As Double
    Public Property _TipoEntidadePatronal As String

    Public Sub New(FKVencimento As Integer, FKPessoal As Integer, Processo As Integer, Nome As String, FF As Integer, Atividade As Integer, ValorIliquido As Double, ValorEntidadePatronal As Double, TipoEntidadePatronal As String)
        _FKVencimento = FKVencimento
        _FKPessoal = FKPessoal
        _Processo = Processo
        _Nome = Nome
        _FF = FF
        _Atividade = Atividade
        _ValorIliquido = ValorIliquido
        _ValorEntidadePatronal = ValorEntidadePatronal
        _TipoEntidadePatronal = TipoEntidadePatronal
    End Sub
End Class
End Namespace
