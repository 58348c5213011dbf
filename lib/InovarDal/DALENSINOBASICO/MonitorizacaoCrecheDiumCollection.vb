Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MonitorizacaoCrecheDiumCollection
		Inherits ActiveList(Of MonitorizacaoCrecheDium, MonitorizacaoCrecheDiumCollection)
	End Class
End Namespace
