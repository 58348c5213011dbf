Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ExameSecundarioCollection
		Inherits ActiveList(Of ExameSecundario, ExameSecundarioCollection)
	End Class
End Namespace
