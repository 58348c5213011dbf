Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class ModuloCollection
		Inherits ActiveList(Of Modulo, ModuloCollection)
	End Class
End Namespace
