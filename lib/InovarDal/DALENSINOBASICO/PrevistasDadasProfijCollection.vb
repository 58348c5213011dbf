Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PrevistasDadasProfijCollection
		Inherits ActiveList(Of PrevistasDadasProfij, PrevistasDadasProfijCollection)
	End Class
End Namespace
