Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DominioCollection
		Inherits ActiveList(Of Dominio, DominioCollection)
	End Class
End Namespace
