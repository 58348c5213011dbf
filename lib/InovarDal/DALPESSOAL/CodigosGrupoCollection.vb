Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class CodigosGrupoCollection
		Inherits ActiveList(Of CodigosGrupo, CodigosGrupoCollection)
	End Class
End Namespace
