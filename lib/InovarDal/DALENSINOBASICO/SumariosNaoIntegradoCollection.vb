Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumariosNaoIntegradoCollection
		Inherits ActiveList(Of SumariosNaoIntegrado, SumariosNaoIntegradoCollection)
	End Class
End Namespace
