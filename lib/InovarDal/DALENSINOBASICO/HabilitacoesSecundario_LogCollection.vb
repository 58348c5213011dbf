Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class HabilitacoesSecundario_LogCollection
		Inherits ActiveList(Of HabilitacoesSecundario_Log, HabilitacoesSecundario_LogCollection)
	End Class
End Namespace
