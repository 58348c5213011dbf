Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ConfirmacoesBlocosReuniaoEncarregadoEducacaoCollection
		Inherits ActiveList(Of ConfirmacoesBlocosReuniaoEncarregadoEducacao, ConfirmacoesBlocosReuniaoEncarregadoEducacaoCollection)
	End Class
End Namespace
