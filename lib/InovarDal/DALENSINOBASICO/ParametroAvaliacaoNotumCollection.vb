Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ParametroAvaliacaoNotumCollection
		Inherits ActiveList(Of ParametroAvaliacaoNotum, ParametroAvaliacaoNotumCollection)
	End Class
End Namespace
