Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class ManualEscolarAnoLetivoCollection
		Inherits ActiveList(Of ManualEscolarAnoLetivo, ManualEscolarAnoLetivoCollection)
	End Class
End Namespace
