Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DistribuicaoModuloVocacionalCollection
		Inherits ActiveList(Of DistribuicaoModuloVocacional, DistribuicaoModuloVocacionalCollection)
	End Class
End Namespace
