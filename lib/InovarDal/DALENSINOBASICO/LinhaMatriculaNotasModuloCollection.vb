Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaMatriculaNotasModuloCollection
		Inherits ActiveList(Of LinhaMatriculaNotasModulo, LinhaMatriculaNotasModuloCollection)
	End Class
End Namespace
