Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class TempoTipoFaltumCollection
		Inherits ActiveList(Of TempoTipoFaltum, TempoTipoFaltumCollection)
	End Class
End Namespace
