Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class MonitorEmpresaCollection
		Inherits ActiveList(Of MonitorEmpresa, MonitorEmpresaCollection)
	End Class
End Namespace
