Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class AnoLectivoCollection
		Inherits ActiveList(Of AnoLectivo, AnoLectivoCollection)
	End Class
End Namespace
