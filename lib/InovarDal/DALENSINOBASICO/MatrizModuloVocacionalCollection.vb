Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatrizModuloVocacionalCollection
		Inherits ActiveList(Of MatrizModuloVocacional, MatrizModuloVocacionalCollection)
	End Class
End Namespace
