Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorSumarioCollection
		Inherits ActiveList(Of ProfessorSumario, ProfessorSumarioCollection)
	End Class
End Namespace
