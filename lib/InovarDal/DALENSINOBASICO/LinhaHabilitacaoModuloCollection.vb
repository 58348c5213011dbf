Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaHabilitacaoModuloCollection
		Inherits ActiveList(Of LinhaHabilitacaoModulo, LinhaHabilitacaoModuloCollection)
	End Class
End Namespace
