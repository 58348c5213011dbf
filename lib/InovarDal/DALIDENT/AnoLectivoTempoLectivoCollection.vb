Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class AnoLectivoTempoLectivoCollection
		Inherits ActiveList(Of AnoLectivoTempoLectivo, AnoLectivoTempoLectivoCollection)
	End Class
End Namespace
