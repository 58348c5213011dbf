Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasOutrosElementosCollection
		Inherits ActiveList(Of EquipaPedagogicaActasOutrosElementos, EquipaPedagogicaActasOutrosElementosCollection)
	End Class
End Namespace
