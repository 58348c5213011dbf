Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaFaltaNaoIntegradoCollection
		Inherits ActiveList(Of MatriculaFaltaNaoIntegrado, MatriculaFaltaNaoIntegradoCollection)
	End Class
End Namespace
