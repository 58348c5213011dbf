Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasOrdemTrabalhosCollection
		Inherits ActiveList(Of EquipaPedagogicaActasOrdemTrabalhos, EquipaPedagogicaActasOrdemTrabalhosCollection)
	End Class
End Namespace
