Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DisciplinasSalaDeEstudoCollection
		Inherits ActiveList(Of DisciplinasSalaDeEstudo, DisciplinasSalaDeEstudoCollection)
	End Class
End Namespace
