Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaFaltaModuloCollection
		Inherits ActiveList(Of MatriculaFaltaModulo, MatriculaFaltaModuloCollection)
	End Class
End Namespace
