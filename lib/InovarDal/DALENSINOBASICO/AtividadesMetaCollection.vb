Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AtividadesMetaCollection
		Inherits ActiveList(Of AtividadesMeta, AtividadesMetaCollection)
	End Class
End Namespace
