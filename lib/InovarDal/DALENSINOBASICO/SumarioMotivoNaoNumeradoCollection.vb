Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumarioMotivoNaoNumeradoCollection
		Inherits ActiveList(Of SumarioMotivoNaoNumerado, SumarioMotivoNaoNumeradoCollection)
	End Class
End Namespace
