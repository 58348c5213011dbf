Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HabilitacoesCEFTipo5e6NotaCollection
		Inherits ActiveList(Of HabilitacoesCEFTipo5e6Nota, HabilitacoesCEFTipo5e6NotaCollection)
	End Class
End Namespace
