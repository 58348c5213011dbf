Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MonitorizacaoCollection
		Inherits ActiveList(Of Monitorizacao, MonitorizacaoCollection)
	End Class
End Namespace
