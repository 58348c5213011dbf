Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class DocumentosSumariosModuloCollection
		Inherits ActiveList(Of DocumentosSumariosModulo, DocumentosSumariosModuloCollection)
	End Class
End Namespace
