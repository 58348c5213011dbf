Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PrevistasDadasPrePriCicloCollection
		Inherits ActiveList(Of PrevistasDadasPrePriCiclo, PrevistasDadasPrePriCicloCollection)
	End Class
End Namespace
