Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class Habilitacoes2CicloNotaCollection
		Inherits ActiveList(Of Habilitacoes2CicloNota, Habilitacoes2CicloNotaCollection)
	End Class
End Namespace
