Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class UtilizadorEmPerfilCollection
		Inherits ActiveList(Of UtilizadorEmPerfil, UtilizadorEmPerfilCollection)
	End Class
End Namespace
