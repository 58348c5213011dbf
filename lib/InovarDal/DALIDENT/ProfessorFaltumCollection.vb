Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class ProfessorFaltumCollection
		Inherits ActiveList(Of ProfessorFaltum, ProfessorFaltumCollection)
	End Class
End Namespace
