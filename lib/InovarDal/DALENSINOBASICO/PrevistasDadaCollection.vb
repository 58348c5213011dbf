Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PrevistasDadaCollection
		Inherits ActiveList(Of PrevistasDada, PrevistasDadaCollection)
	End Class
End Namespace
