Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasOutrosElementoCollection
		Inherits ActiveList(Of EquipaPedagogicaActasOutrosElemento, EquipaPedagogicaActasOutrosElementoCollection)
	End Class
End Namespace
