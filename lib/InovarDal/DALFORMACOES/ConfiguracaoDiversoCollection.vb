Imports SubSonic

Namespace DALFORMACOES
	<Serializable()> _
	Public Partial Class ConfiguracaoDiversoCollection
		Inherits ActiveList(Of ConfiguracaoDiverso, ConfiguracaoDiversoCollection)
	End Class
End Namespace
