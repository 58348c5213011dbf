Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProtocoloEmpresaCollection
		Inherits ActiveList(Of ProtocoloEmpresa, ProtocoloEmpresaCollection)
	End Class
End Namespace
