Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class SumarioApoioApagadoCollection
		Inherits ActiveList(Of SumarioApoioApagado, SumarioApoioApagadoCollection)
	End Class
End Namespace
