Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class TabelaAvaliacaoDesempenhoCollection
		Inherits ActiveList(Of TabelaAvaliacaoDesempenho, TabelaAvaliacaoDesempenhoCollection)
	End Class
End Namespace
