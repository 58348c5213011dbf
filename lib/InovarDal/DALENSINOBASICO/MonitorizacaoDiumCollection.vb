Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MonitorizacaoDiumCollection
		Inherits ActiveList(Of MonitorizacaoDium, MonitorizacaoDiumCollection)
	End Class
End Namespace
