Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class DocumentosSumariosDiarioCollection
		Inherits ActiveList(Of DocumentosSumariosDiario, DocumentosSumariosDiarioCollection)
	End Class
End Namespace
