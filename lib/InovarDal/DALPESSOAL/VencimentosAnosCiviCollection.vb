Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class VencimentosAnosCiviCollection
		Inherits ActiveList(Of VencimentosAnosCivi, VencimentosAnosCiviCollection)
	End Class
End Namespace
