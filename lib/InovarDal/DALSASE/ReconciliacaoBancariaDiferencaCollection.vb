Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class ReconciliacaoBancariaDiferencaCollection
		Inherits ActiveList(Of ReconciliacaoBancariaDiferenca, ReconciliacaoBancariaDiferencaCollection)
	End Class
End Namespace
