Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class ProfessorGrupoCollection
		Inherits ActiveList(Of ProfessorGrupo, ProfessorGrupoCollection)
	End Class
End Namespace
