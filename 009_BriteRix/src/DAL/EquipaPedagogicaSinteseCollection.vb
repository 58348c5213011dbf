Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class EquipaPedagogicaSinteseCollection
		Inherits ActiveList(Of EquipaPedagogicaSintese, EquipaPedagogicaSinteseCollection)
	End Class
End Namespace
