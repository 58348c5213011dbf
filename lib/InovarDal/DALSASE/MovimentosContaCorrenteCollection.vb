Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class MovimentosContaCorrenteCollection
		Inherits ActiveList(Of MovimentosContaCorrente, MovimentosContaCorrenteCollection)
	End Class
End Namespace
