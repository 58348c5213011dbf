Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class Habilitacoes3CicloNotaCollection
		Inherits ActiveList(Of Habilitacoes3CicloNota, Habilitacoes3CicloNotaCollection)
	End Class
End Namespace
