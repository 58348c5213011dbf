Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActaCollection
		Inherits ActiveList(Of EquipaPedagogicaActa, EquipaPedagogicaActaCollection)
	End Class
End Namespace
