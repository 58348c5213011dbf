Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HabilitacoesSecundarioCollection
		Inherits ActiveList(Of HabilitacoesSecundario, HabilitacoesSecundarioCollection)
	End Class
End Namespace
