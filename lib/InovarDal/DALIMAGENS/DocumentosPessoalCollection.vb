Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class DocumentosPessoalCollection
		Inherits ActiveList(Of DocumentosPessoal, DocumentosPessoalCollection)
	End Class
End Namespace
