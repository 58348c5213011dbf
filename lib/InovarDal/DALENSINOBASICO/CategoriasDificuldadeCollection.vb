Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class CategoriasDificuldadeCollection
		Inherits ActiveList(Of CategoriasDificuldade, CategoriasDificuldadeCollection)
	End Class
End Namespace
