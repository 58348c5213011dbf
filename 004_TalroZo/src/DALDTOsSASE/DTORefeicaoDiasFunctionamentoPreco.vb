' Ties a list of DTORefeicao counts to an operating-day count and a Double price.
' DTORefeicoesEscola keeps these under Ligeiras, and the list is stored by reference.
Namespace DALDTOsSASE
Public Class DTORefeicaoDiasFunctionamentoPreco

    Public Property DiasFunconamento As Integer
    Public Property Preco As Double
    Public Property ListaRefeicao As Generic.List(Of DTORefeicao)

    Public Sub New(ByVal nDiasFuncionamento As Integer, ByVal preco As Double, ByVal lRefeicao As Generic.List(Of DTORefeicao))
        _DiasFunconamento = nDiasFuncionamento
        _Preco = preco
        _ListaRefeicao = lRefeicao
    End Sub

End Class
End Namespace
