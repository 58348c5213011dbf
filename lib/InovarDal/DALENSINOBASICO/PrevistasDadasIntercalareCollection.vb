Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PrevistasDadasIntercalareCollection
		Inherits ActiveList(Of PrevistasDadasIntercalare, PrevistasDadasIntercalareCollection)
	End Class
End Namespace
