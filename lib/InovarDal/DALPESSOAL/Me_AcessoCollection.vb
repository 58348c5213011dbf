Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class Me_AcessoCollection
		Inherits ActiveList(Of Me_Acesso, Me_AcessoCollection)
	End Class
End Namespace
