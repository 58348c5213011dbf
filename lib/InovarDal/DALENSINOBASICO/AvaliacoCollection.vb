Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AvaliacoCollection
		Inherits ActiveList(Of Avaliaco, AvaliacoCollection)
	End Class
End Namespace
