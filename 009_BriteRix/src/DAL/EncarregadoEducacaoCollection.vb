Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class EncarregadoEducacaoCollection
		Inherits ActiveList(Of EncarregadoEducacao, EncarregadoEducacaoCollection)
	End Class
End Namespace
