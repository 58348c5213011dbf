Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumarioApagadoModuloCollection
		Inherits ActiveList(Of SumarioApagadoModulo, SumarioApagadoModuloCollection)
	End Class
End Namespace
