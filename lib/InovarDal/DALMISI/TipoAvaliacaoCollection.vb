Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class TipoAvaliacaoCollection
		Inherits ActiveList(Of TipoAvaliacao, TipoAvaliacaoCollection)
	End Class
End Namespace
