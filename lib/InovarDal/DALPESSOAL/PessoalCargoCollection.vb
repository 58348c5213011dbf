Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class PessoalCargoCollection
		Inherits ActiveList(Of PessoalCargo, PessoalCargoCollection)
	End Class
End Namespace
