Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class NumeroInternoENECollection
		Inherits ActiveList(Of NumeroInternoENE, NumeroInternoENECollection)
	End Class
End Namespace
