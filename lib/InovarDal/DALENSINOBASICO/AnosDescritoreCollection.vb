Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AnosDescritoreCollection
		Inherits ActiveList(Of AnosDescritore, AnosDescritoreCollection)
	End Class
End Namespace
