Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class TipoRefeicaoCollection
		Inherits ActiveList(Of TipoRefeicao, TipoRefeicaoCollection)
	End Class
End Namespace
