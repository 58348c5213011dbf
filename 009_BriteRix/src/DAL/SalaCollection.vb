Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class SalaCollection
		Inherits ActiveList(Of Sala, SalaCollection)
	End Class
End Namespace
