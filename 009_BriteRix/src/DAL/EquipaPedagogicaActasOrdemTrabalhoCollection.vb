Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasOrdemTrabalhoCollection
		Inherits ActiveList(Of EquipaPedagogicaActasOrdemTrabalho, EquipaPedagogicaActasOrdemTrabalhoCollection)
	End Class
End Namespace
