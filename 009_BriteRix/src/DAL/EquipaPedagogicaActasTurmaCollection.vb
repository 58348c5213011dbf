Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasTurmaCollection
		Inherits ActiveList(Of EquipaPedagogicaActasTurma, EquipaPedagogicaActasTurmaCollection)
	End Class
End Namespace
