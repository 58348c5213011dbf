Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class MotivosSumarioNaoNumeradoCollection
		Inherits ActiveList(Of MotivosSumarioNaoNumerado, MotivosSumarioNaoNumeradoCollection)
	End Class
End Namespace
