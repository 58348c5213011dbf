Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DisciplinaENECollection
		Inherits ActiveList(Of DisciplinaENE, DisciplinaENECollection)
	End Class
End Namespace
