Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class EncargoProdutoCollection
		Inherits ActiveList(Of EncargoProduto, EncargoProdutoCollection)
	End Class
End Namespace
