Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class OfertaTurnoCollection
		Inherits ActiveList(Of OfertaTurno, OfertaTurnoCollection)
	End Class
End Namespace
