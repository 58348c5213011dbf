Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumarioApagadoCollection
		Inherits ActiveList(Of SumarioApagado, SumarioApagadoCollection)
	End Class
End Namespace
