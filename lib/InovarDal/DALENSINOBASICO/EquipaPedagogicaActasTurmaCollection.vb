Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasTurmaCollection
		Inherits ActiveList(Of EquipaPedagogicaActasTurma, EquipaPedagogicaActasTurmaCollection)
	End Class
End Namespace
