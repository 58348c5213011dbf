Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PlanificacaoMensalCollection
		Inherits ActiveList(Of PlanificacaoMensal, PlanificacaoMensalCollection)
	End Class
End Namespace
