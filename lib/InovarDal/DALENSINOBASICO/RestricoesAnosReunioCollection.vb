Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RestricoesAnosReunioCollection
		Inherits ActiveList(Of RestricoesAnosReunio, RestricoesAnosReunioCollection)
	End Class
End Namespace
