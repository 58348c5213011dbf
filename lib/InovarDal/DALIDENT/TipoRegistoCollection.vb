Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class TipoRegistoCollection
		Inherits ActiveList(Of TipoRegisto, TipoRegistoCollection)
	End Class
End Namespace
