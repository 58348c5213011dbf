Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorDisciplinasSalaDeEstudoCollection
		Inherits ActiveList(Of ProfessorDisciplinasSalaDeEstudo, ProfessorDisciplinasSalaDeEstudoCollection)
	End Class
End Namespace
