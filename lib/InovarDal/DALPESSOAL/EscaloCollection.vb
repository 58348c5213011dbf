Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class EscaloCollection
		Inherits ActiveList(Of Escalo, EscaloCollection)
	End Class
End Namespace
