Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class ProfessorCargaHorariumCollection
		Inherits ActiveList(Of ProfessorCargaHorarium, ProfessorCargaHorariumCollection)
	End Class
End Namespace
