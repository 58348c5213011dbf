Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class Z_TipoIdentificacaoCollection
		Inherits ActiveList(Of Z_TipoIdentificacao, Z_TipoIdentificacaoCollection)
	End Class
End Namespace
