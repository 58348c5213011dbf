Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class AnoLectivoCollection
		Inherits ActiveList(Of AnoLectivo, AnoLectivoCollection)
	End Class
End Namespace
