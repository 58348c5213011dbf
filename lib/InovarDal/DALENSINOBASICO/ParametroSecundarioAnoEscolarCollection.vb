Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ParametroSecundarioAnoEscolarCollection
		Inherits ActiveList(Of ParametroSecundarioAnoEscolar, ParametroSecundarioAnoEscolarCollection)
	End Class
End Namespace
