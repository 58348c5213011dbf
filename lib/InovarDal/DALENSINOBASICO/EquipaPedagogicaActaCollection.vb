Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActaCollection
		Inherits ActiveList(Of EquipaPedagogicaActa, EquipaPedagogicaActaCollection)
	End Class
End Namespace
