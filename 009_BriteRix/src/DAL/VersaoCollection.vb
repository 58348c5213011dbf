Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class VersaoCollection
		Inherits ActiveList(Of Versao, VersaoCollection)
	End Class
End Namespace
