Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class FeriadosAnoLetivoCollection
		Inherits ActiveList(Of FeriadosAnoLetivo, FeriadosAnoLetivoCollection)
	End Class
End Namespace
