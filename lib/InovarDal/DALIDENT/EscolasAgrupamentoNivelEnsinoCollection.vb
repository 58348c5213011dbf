Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class EscolasAgrupamentoNivelEnsinoCollection
		Inherits ActiveList(Of EscolasAgrupamentoNivelEnsino, EscolasAgrupamentoNivelEnsinoCollection)
	End Class
End Namespace
