Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class GrupoOpcaoDisciplinarCollection
		Inherits ActiveList(Of GrupoOpcaoDisciplinar, GrupoOpcaoDisciplinarCollection)
	End Class
End Namespace
