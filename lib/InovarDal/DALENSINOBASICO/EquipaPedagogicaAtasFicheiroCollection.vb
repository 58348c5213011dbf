Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EquipaPedagogicaAtasFicheiroCollection
		Inherits ActiveList(Of EquipaPedagogicaAtasFicheiro, EquipaPedagogicaAtasFicheiroCollection)
	End Class
End Namespace
