Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class ProfessorCollection
		Inherits ActiveList(Of Professor, ProfessorCollection)
	End Class
End Namespace
