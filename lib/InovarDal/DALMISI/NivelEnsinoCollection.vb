Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class NivelEnsinoCollection
		Inherits ActiveList(Of NivelEnsino, NivelEnsinoCollection)
	End Class
End Namespace
