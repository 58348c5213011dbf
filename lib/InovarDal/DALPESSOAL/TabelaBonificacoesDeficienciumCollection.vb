Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class TabelaBonificacoesDeficienciumCollection
		Inherits ActiveList(Of TabelaBonificacoesDeficiencium, TabelaBonificacoesDeficienciumCollection)
	End Class
End Namespace
