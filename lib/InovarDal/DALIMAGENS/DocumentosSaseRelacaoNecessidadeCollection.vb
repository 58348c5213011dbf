Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class DocumentosSaseRelacaoNecessidadeCollection
		Inherits ActiveList(Of DocumentosSaseRelacaoNecessidade, DocumentosSaseRelacaoNecessidadeCollection)
	End Class
End Namespace
