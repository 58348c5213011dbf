Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class ManualEscolarCollection
		Inherits ActiveList(Of ManualEscolar, ManualEscolarCollection)
	End Class
End Namespace
