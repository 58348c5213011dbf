Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class TabFeriadoCollection
		Inherits ActiveList(Of TabFeriado, TabFeriadoCollection)
	End Class
End Namespace
