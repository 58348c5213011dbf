Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhasApoioCollection
		Inherits ActiveList(Of LinhasApoio, LinhasApoioCollection)
	End Class
End Namespace
