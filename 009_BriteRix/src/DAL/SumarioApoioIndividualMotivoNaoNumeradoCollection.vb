Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class SumarioApoioIndividualMotivoNaoNumeradoCollection
		Inherits ActiveList(Of SumarioApoioIndividualMotivoNaoNumerado, SumarioApoioIndividualMotivoNaoNumeradoCollection)
	End Class
End Namespace
