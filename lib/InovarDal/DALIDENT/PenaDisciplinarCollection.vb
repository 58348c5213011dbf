Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class PenaDisciplinarCollection
		Inherits ActiveList(Of PenaDisciplinar, PenaDisciplinarCollection)
	End Class
End Namespace
