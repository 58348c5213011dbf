Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class AreaCollection
		Inherits ActiveList(Of Area, AreaCollection)
	End Class
End Namespace
