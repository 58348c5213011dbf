Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class InscricoCollection
		Inherits ActiveList(Of Inscrico, InscricoCollection)
	End Class
End Namespace
