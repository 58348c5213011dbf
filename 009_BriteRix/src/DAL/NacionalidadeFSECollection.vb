Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class NacionalidadeFSECollection
		Inherits ActiveList(Of NacionalidadeFSE, NacionalidadeFSECollection)
	End Class
End Namespace
