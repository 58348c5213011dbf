Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class Habilitacoes1CicloNotaCollection
		Inherits ActiveList(Of Habilitacoes1CicloNota, Habilitacoes1CicloNotaCollection)
	End Class
End Namespace
