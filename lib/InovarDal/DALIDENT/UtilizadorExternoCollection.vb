Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class UtilizadorExternoCollection
		Inherits ActiveList(Of UtilizadorExterno, UtilizadorExternoCollection)
	End Class
End Namespace
