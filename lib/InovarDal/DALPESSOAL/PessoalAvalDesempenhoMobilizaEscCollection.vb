Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class PessoalAvalDesempenhoMobilizaEscCollection
		Inherits ActiveList(Of PessoalAvalDesempenhoMobilizaEsc, PessoalAvalDesempenhoMobilizaEscCollection)
	End Class
End Namespace
