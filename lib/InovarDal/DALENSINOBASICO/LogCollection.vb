Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LogCollection
		Inherits ActiveList(Of Log, LogCollection)
	End Class
End Namespace
