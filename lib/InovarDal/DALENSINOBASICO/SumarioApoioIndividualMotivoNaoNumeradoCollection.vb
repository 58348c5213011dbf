Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumarioApoioIndividualMotivoNaoNumeradoCollection
		Inherits ActiveList(Of SumarioApoioIndividualMotivoNaoNumerado, SumarioApoioIndividualMotivoNaoNumeradoCollection)
	End Class
End Namespace
