Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HabilitacoesSecundarioNotaCollection
		Inherits ActiveList(Of HabilitacoesSecundarioNota, HabilitacoesSecundarioNotaCollection)
	End Class
End Namespace
