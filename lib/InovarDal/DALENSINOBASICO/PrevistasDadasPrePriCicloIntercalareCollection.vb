Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PrevistasDadasPrePriCicloIntercalareCollection
		Inherits ActiveList(Of PrevistasDadasPrePriCicloIntercalare, PrevistasDadasPrePriCicloIntercalareCollection)
	End Class
End Namespace
