Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class PessoalAulasObservadaCollection
		Inherits ActiveList(Of PessoalAulasObservada, PessoalAulasObservadaCollection)
	End Class
End Namespace
