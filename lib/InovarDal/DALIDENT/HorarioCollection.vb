Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HorarioCollection
		Inherits ActiveList(Of Horario, HorarioCollection)
	End Class
End Namespace
