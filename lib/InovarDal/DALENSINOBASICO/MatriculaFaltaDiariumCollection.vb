Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaFaltaDiariumCollection
		Inherits ActiveList(Of MatriculaFaltaDiarium, MatriculaFaltaDiariumCollection)
	End Class
End Namespace
