Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class ControloAcessosSaseCollection
		Inherits ActiveList(Of ControloAcessosSase, ControloAcessosSaseCollection)
	End Class
End Namespace
