Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MonitorizacaoMetaCollection
		Inherits ActiveList(Of MonitorizacaoMeta, MonitorizacaoMetaCollection)
	End Class
End Namespace
