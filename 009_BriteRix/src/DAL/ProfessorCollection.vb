Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class ProfessorCollection
		Inherits ActiveList(Of Professor, ProfessorCollection)
	End Class
End Namespace
