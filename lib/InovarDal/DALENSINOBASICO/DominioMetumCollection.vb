Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DominioMetumCollection
		Inherits ActiveList(Of DominioMetum, DominioMetumCollection)
	End Class
End Namespace
