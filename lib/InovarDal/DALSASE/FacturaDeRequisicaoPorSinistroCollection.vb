Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class FacturaDeRequisicaoPorSinistroCollection
		Inherits ActiveList(Of FacturaDeRequisicaoPorSinistro, FacturaDeRequisicaoPorSinistroCollection)
	End Class
End Namespace
