Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class TipoFaltumCollection
		Inherits ActiveList(Of TipoFaltum, TipoFaltumCollection)
	End Class
End Namespace
