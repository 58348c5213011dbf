Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DisciplinasENEBCollection
		Inherits ActiveList(Of DisciplinasENEB, DisciplinasENEBCollection)
	End Class
End Namespace
