Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ParametroAvaliacaoCollection
		Inherits ActiveList(Of ParametroAvaliacao, ParametroAvaliacaoCollection)
	End Class
End Namespace
