Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RegistoExameCollection
		Inherits ActiveList(Of RegistoExame, RegistoExameCollection)
	End Class
End Namespace
