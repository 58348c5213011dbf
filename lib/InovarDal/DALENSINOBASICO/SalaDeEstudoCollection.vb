Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SalaDeEstudoCollection
		Inherits ActiveList(Of SalaDeEstudo, SalaDeEstudoCollection)
	End Class
End Namespace
