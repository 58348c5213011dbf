Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class Habilitacoes2CicloNotasCEFCollection
		Inherits ActiveList(Of Habilitacoes2CicloNotasCEF, Habilitacoes2CicloNotasCEFCollection)
	End Class
End Namespace
