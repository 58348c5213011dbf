Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaMatriculaModuloVocacionalCollection
		Inherits ActiveList(Of LinhaMatriculaModuloVocacional, LinhaMatriculaModuloVocacionalCollection)
	End Class
End Namespace
