Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EmpresaCollection
		Inherits ActiveList(Of Empresa, EmpresaCollection)
	End Class
End Namespace
