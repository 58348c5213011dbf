Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaMatriculaModuloCollection
		Inherits ActiveList(Of LinhaMatriculaModulo, LinhaMatriculaModuloCollection)
	End Class
End Namespace
