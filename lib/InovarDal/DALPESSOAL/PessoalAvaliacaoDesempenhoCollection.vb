Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class PessoalAvaliacaoDesempenhoCollection
		Inherits ActiveList(Of PessoalAvaliacaoDesempenho, PessoalAvaliacaoDesempenhoCollection)
	End Class
End Namespace
