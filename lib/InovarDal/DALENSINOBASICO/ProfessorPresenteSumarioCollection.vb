Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorPresenteSumarioCollection
		Inherits ActiveList(Of ProfessorPresenteSumario, ProfessorPresenteSumarioCollection)
	End Class
End Namespace
