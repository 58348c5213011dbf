Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorTesteCollection
		Inherits ActiveList(Of ProfessorTeste, ProfessorTesteCollection)
	End Class
End Namespace
