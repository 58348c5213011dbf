Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MetaCollection
		Inherits ActiveList(Of Meta, MetaCollection)
	End Class
End Namespace
