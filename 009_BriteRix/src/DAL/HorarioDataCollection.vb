Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class HorarioDataCollection
		Inherits ActiveList(Of HorarioData, HorarioDataCollection)
	End Class
End Namespace
