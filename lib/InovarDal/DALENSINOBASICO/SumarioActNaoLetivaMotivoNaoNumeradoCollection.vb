Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumarioActNaoLetivaMotivoNaoNumeradoCollection
		Inherits ActiveList(Of SumarioActNaoLetivaMotivoNaoNumerado, SumarioActNaoLetivaMotivoNaoNumeradoCollection)
	End Class
End Namespace
