Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class CoordenadorEscolaAgrupamentoCollection
		Inherits ActiveList(Of CoordenadorEscolaAgrupamento, CoordenadorEscolaAgrupamentoCollection)
	End Class
End Namespace
