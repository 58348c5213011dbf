Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class EncarregadoEducacaoCollection
		Inherits ActiveList(Of EncarregadoEducacao, EncarregadoEducacaoCollection)
	End Class
End Namespace
