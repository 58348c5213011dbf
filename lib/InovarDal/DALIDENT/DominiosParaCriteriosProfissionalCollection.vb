Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class DominiosParaCriteriosProfissionalCollection
		Inherits ActiveList(Of DominiosParaCriteriosProfissional, DominiosParaCriteriosProfissionalCollection)
	End Class
End Namespace
