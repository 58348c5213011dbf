Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class SumarioFaltaApoioIndividualCollection
		Inherits ActiveList(Of SumarioFaltaApoioIndividual, SumarioFaltaApoioIndividualCollection)
	End Class
End Namespace
