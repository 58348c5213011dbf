Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class FicheiroRegistoDisciplinarCollection
		Inherits ActiveList(Of FicheiroRegistoDisciplinar, FicheiroRegistoDisciplinarCollection)
	End Class
End Namespace
