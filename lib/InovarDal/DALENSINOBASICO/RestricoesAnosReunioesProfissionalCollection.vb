Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RestricoesAnosReunioesProfissionalCollection
		Inherits ActiveList(Of RestricoesAnosReunioesProfissional, RestricoesAnosReunioesProfissionalCollection)
	End Class
End Namespace
