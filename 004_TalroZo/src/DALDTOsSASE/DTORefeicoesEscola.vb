' Gathers a school's meal data for DTOCantinaEscola: student counts, ordered and served meals,
' light meals with days and price, supplements, and an integer additional rate. The constructor
' stores every list by reference without copying or null checks.
Namespace DALDTOsSASE
Public Class DTORefeicoesEscola

	Public Property NumAlunos As Generic.List(Of DTONumAlunos)
	Public Property Encomendas As Generic.List(Of DTORefeicao)
	Public Property Servidas As Generic.List(Of DTORefeicao)
	Public Property TaxaAdicional As Integer
	Public Property Ligeiras As Generic.List(Of DTORefeicaoDiasFunctionamentoPreco)
	Public Property SuplementosAlimentares As Generic.List(Of DTOSuplementosAlimentares)

	''' <summary>
	''' The argument order differs from the property order: encomendas comes before the student
	''' counts. Callers passing positional arguments must follow this order, since both are lists of
	''' different types.
	''' </summary>
	Public Sub New(ByVal lEncomendas As Generic.List(Of DTORefeicao), ByVal lNumAlunos As Generic.List(Of DTONumAlunos), ByVal lServidas As Generic.List(Of DTORefeicao), ByVal valorTaxaAdicional As Integer, ByVal lLigeiras As Generic.List(Of DTORefeicaoDiasFunctionamentoPreco), ByVal lSuplementosAlimentares As Generic.List(Of DTOSuplementosAlimentares))
		_Encomendas = lEncomendas
		_NumAlunos = lNumAlunos
		_Servidas = lServidas
		_TaxaAdicional = valorTaxaAdicional
		_Ligeiras = lLigeiras
		_SuplementosAlimentares = lSuplementosAlimentares
	End Sub

End Class
End Namespace
