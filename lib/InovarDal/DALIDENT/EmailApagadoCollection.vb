Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class EmailApagadoCollection
		Inherits ActiveList(Of EmailApagado, EmailApagadoCollection)
	End Class
End Namespace
