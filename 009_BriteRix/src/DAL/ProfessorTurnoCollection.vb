Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class ProfessorTurnoCollection
		Inherits ActiveList(Of ProfessorTurno, ProfessorTurnoCollection)
	End Class
End Namespace
