Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class PercursoPosEscolaCollection
		Inherits ActiveList(Of PercursoPosEscola, PercursoPosEscolaCollection)
	End Class
End Namespace
