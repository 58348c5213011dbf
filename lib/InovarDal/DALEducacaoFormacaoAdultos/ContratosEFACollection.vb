Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class ContratosEFACollection
		Inherits ActiveList(Of ContratosEFA, ContratosEFACollection)
	End Class
End Namespace
