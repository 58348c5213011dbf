Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HabilitacoesNotaCollection
		Inherits ActiveList(Of HabilitacoesNota, HabilitacoesNotaCollection)
	End Class
End Namespace
