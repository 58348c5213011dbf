Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaFaltumCollection
		Inherits ActiveList(Of MatriculaFaltum, MatriculaFaltumCollection)
	End Class
End Namespace
