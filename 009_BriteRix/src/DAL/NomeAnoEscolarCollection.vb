Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class NomeAnoEscolarCollection
		Inherits ActiveList(Of NomeAnoEscolar, NomeAnoEscolarCollection)
	End Class
End Namespace
