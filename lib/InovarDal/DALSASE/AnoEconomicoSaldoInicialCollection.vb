Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class AnoEconomicoSaldoInicialCollection
		Inherits ActiveList(Of AnoEconomicoSaldoInicial, AnoEconomicoSaldoInicialCollection)
	End Class
End Namespace
