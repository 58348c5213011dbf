Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class FctCollection
		Inherits ActiveList(Of Fct, FctCollection)
	End Class
End Namespace
