Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class LogCollection
		Inherits ActiveList(Of Log, LogCollection)
	End Class
End Namespace
