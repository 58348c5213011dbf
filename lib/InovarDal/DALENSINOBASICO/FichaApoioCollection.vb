Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class FichaApoioCollection
		Inherits ActiveList(Of FichaApoio, FichaApoioCollection)
	End Class
End Namespace
