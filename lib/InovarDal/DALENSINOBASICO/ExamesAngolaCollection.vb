Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ExamesAngolaCollection
		Inherits ActiveList(Of ExamesAngola, ExamesAngolaCollection)
	End Class
End Namespace
