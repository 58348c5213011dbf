Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class ConfiguracaoDiversosCollection
		Inherits ActiveList(Of ConfiguracaoDiversos, ConfiguracaoDiversosCollection)
	End Class
End Namespace
