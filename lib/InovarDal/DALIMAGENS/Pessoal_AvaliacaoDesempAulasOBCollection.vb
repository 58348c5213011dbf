Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class Pessoal_AvaliacaoDesempAulasOBCollection
		Inherits ActiveList(Of Pessoal_AvaliacaoDesempAulasOB, Pessoal_AvaliacaoDesempAulasOBCollection)
	End Class
End Namespace
