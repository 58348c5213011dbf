Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class Habilitacoes3CicloNotasCEFCollection
		Inherits ActiveList(Of Habilitacoes3CicloNotasCEF, Habilitacoes3CicloNotasCEFCollection)
	End Class
End Namespace
