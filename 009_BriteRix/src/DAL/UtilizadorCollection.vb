Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class UtilizadorCollection
		Inherits ActiveList(Of Utilizador, UtilizadorCollection)
	End Class
End Namespace
