Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class AvaliacaoQualitativaCollection
		Inherits ActiveList(Of AvaliacaoQualitativa, AvaliacaoQualitativaCollection)
	End Class
End Namespace
