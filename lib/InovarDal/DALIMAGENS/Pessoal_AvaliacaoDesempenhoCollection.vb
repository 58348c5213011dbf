Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class Pessoal_AvaliacaoDesempenhoCollection
		Inherits ActiveList(Of Pessoal_AvaliacaoDesempenho, Pessoal_AvaliacaoDesempenhoCollection)
	End Class
End Namespace
