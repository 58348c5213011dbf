Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class MotivoDisciplinarCollection
		Inherits ActiveList(Of MotivoDisciplinar, MotivoDisciplinarCollection)
	End Class
End Namespace
