Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DescritoreCollection
		Inherits ActiveList(Of Descritore, DescritoreCollection)
	End Class
End Namespace
