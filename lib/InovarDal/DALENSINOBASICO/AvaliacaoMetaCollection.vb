Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AvaliacaoMetaCollection
		Inherits ActiveList(Of AvaliacaoMeta, AvaliacaoMetaCollection)
	End Class
End Namespace
