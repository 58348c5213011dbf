Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class PerfilCollection
		Inherits ActiveList(Of Perfil, PerfilCollection)
	End Class
End Namespace
