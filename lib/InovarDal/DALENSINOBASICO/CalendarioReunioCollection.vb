Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class CalendarioReunioCollection
		Inherits ActiveList(Of CalendarioReunio, CalendarioReunioCollection)
	End Class
End Namespace
