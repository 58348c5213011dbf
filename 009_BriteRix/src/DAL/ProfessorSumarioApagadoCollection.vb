Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class ProfessorSumarioApagadoCollection
		Inherits ActiveList(Of ProfessorSumarioApagado, ProfessorSumarioApagadoCollection)
	End Class
End Namespace
