Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasOrdemTrabalhoCollection
		Inherits ActiveList(Of EquipaPedagogicaActasOrdemTrabalho, EquipaPedagogicaActasOrdemTrabalhoCollection)
	End Class
End Namespace
