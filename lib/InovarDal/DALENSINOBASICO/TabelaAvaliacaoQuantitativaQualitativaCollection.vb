Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class TabelaAvaliacaoQuantitativaQualitativaCollection
		Inherits ActiveList(Of TabelaAvaliacaoQuantitativaQualitativa, TabelaAvaliacaoQuantitativaQualitativaCollection)
	End Class
End Namespace
