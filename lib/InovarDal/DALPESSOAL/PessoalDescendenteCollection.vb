Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class PessoalDescendenteCollection
		Inherits ActiveList(Of PessoalDescendente, PessoalDescendenteCollection)
	End Class
End Namespace
