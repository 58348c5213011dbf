Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class SumarioApoioIndividualCollection
		Inherits ActiveList(Of SumarioApoioIndividual, SumarioApoioIndividualCollection)
	End Class
End Namespace
