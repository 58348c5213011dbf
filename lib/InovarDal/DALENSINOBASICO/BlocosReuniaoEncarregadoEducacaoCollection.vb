Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class BlocosReuniaoEncarregadoEducacaoCollection
		Inherits ActiveList(Of BlocosReuniaoEncarregadoEducacao, BlocosReuniaoEncarregadoEducacaoCollection)
	End Class
End Namespace
