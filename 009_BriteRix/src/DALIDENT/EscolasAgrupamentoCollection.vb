Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class EscolasAgrupamentoCollection
		Inherits ActiveList(Of EscolasAgrupamento, EscolasAgrupamentoCollection)
	End Class
End Namespace
