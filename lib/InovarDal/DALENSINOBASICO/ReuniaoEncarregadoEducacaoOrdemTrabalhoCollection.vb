Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ReuniaoEncarregadoEducacaoOrdemTrabalhoCollection
		Inherits ActiveList(Of ReuniaoEncarregadoEducacaoOrdemTrabalho, ReuniaoEncarregadoEducacaoOrdemTrabalhoCollection)
	End Class
End Namespace
