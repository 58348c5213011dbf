Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RegistoDeEnsinoDomesticoCollection
		Inherits ActiveList(Of RegistoDeEnsinoDomestico, RegistoDeEnsinoDomesticoCollection)
	End Class
End Namespace
