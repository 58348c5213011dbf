Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AlunosBlocosReuniaoEncarregadoEducacaoCollection
		Inherits ActiveList(Of AlunosBlocosReuniaoEncarregadoEducacao, AlunosBlocosReuniaoEncarregadoEducacaoCollection)
	End Class
End Namespace
