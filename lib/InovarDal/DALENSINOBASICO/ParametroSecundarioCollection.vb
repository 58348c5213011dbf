Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ParametroSecundarioCollection
		Inherits ActiveList(Of ParametroSecundario, ParametroSecundarioCollection)
	End Class
End Namespace
