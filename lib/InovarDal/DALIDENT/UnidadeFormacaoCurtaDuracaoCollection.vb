Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class UnidadeFormacaoCurtaDuracaoCollection
		Inherits ActiveList(Of UnidadeFormacaoCurtaDuracao, UnidadeFormacaoCurtaDuracaoCollection)
	End Class
End Namespace
