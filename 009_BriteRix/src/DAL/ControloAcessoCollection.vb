Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class ControloAcessoCollection
		Inherits ActiveList(Of ControloAcesso, ControloAcessoCollection)
	End Class
End Namespace
