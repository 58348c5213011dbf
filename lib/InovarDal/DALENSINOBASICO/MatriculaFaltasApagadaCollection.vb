Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaFaltasApagadaCollection
		Inherits ActiveList(Of MatriculaFaltasApagada, MatriculaFaltasApagadaCollection)
	End Class
End Namespace
