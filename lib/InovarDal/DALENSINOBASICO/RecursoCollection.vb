Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RecursoCollection
		Inherits ActiveList(Of Recurso, RecursoCollection)
	End Class
End Namespace
