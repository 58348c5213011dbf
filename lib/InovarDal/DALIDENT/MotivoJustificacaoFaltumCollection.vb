Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class MotivoJustificacaoFaltumCollection
		Inherits ActiveList(Of MotivoJustificacaoFaltum, MotivoJustificacaoFaltumCollection)
	End Class
End Namespace
