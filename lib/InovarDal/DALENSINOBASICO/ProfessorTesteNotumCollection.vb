Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorTesteNotumCollection
		Inherits ActiveList(Of ProfessorTesteNotum, ProfessorTesteNotumCollection)
	End Class
End Namespace
