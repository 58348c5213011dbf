Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PlanificacaoSemanalCollection
		Inherits ActiveList(Of PlanificacaoSemanal, PlanificacaoSemanalCollection)
	End Class
End Namespace
