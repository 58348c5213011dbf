Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DistribuicaoModularCollection
		Inherits ActiveList(Of DistribuicaoModular, DistribuicaoModularCollection)
	End Class
End Namespace
