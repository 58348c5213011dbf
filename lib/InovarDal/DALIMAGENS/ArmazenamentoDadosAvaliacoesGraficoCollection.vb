Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class ArmazenamentoDadosAvaliacoesGraficoCollection
		Inherits ActiveList(Of ArmazenamentoDadosAvaliacoesGrafico, ArmazenamentoDadosAvaliacoesGraficoCollection)
	End Class
End Namespace
