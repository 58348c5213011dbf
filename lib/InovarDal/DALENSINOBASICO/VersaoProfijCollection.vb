Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class VersaoProfijCollection
		Inherits ActiveList(Of VersaoProfij, VersaoProfijCollection)
	End Class
End Namespace
