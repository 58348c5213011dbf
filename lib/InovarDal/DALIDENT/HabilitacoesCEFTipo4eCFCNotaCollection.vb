Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HabilitacoesCEFTipo4eCFCNotaCollection
		Inherits ActiveList(Of HabilitacoesCEFTipo4eCFCNota, HabilitacoesCEFTipo4eCFCNotaCollection)
	End Class
End Namespace
