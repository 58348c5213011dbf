Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class ControloAcessosPessoalCollection
		Inherits ActiveList(Of ControloAcessosPessoal, ControloAcessosPessoalCollection)
	End Class
End Namespace
