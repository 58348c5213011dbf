Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaNotasApagadaCollection
		Inherits ActiveList(Of MatriculaNotasApagada, MatriculaNotasApagadaCollection)
	End Class
End Namespace
