Imports SubSonic

Namespace DALFORMACOES
	<Serializable()> _
	Public Partial Class SumarioCollection
		Inherits ActiveList(Of Sumario, SumarioCollection)
	End Class
End Namespace
