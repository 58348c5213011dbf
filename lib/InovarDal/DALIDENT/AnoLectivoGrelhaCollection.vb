Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class AnoLectivoGrelhaCollection
		Inherits ActiveList(Of AnoLectivoGrelha, AnoLectivoGrelhaCollection)
	End Class
End Namespace
