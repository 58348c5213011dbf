Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AlunosProfessorDisciplinasSalaDeEstudoCollection
		Inherits ActiveList(Of AlunosProfessorDisciplinasSalaDeEstudo, AlunosProfessorDisciplinasSalaDeEstudoCollection)
	End Class
End Namespace
