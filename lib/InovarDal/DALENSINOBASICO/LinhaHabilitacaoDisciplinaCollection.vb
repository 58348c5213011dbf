Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaHabilitacaoDisciplinaCollection
		Inherits ActiveList(Of LinhaHabilitacaoDisciplina, LinhaHabilitacaoDisciplinaCollection)
	End Class
End Namespace
