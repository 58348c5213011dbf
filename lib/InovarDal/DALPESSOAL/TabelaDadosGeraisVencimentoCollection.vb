Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class TabelaDadosGeraisVencimentoCollection
		Inherits ActiveList(Of TabelaDadosGeraisVencimento, TabelaDadosGeraisVencimentoCollection)
	End Class
End Namespace
