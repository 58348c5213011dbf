Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class ReconciliacaoBancariaDepositoCollection
		Inherits ActiveList(Of ReconciliacaoBancariaDeposito, ReconciliacaoBancariaDepositoCollection)
	End Class
End Namespace
