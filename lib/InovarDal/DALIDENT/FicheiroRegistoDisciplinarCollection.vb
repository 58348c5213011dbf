Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class FicheiroRegistoDisciplinarCollection
		Inherits ActiveList(Of FicheiroRegistoDisciplinar, FicheiroRegistoDisciplinarCollection)
	End Class
End Namespace
