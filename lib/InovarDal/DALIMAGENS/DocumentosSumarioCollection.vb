Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class DocumentosSumarioCollection
		Inherits ActiveList(Of DocumentosSumario, DocumentosSumarioCollection)
	End Class
End Namespace
