Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ResultadosEsperadoCollection
		Inherits ActiveList(Of ResultadosEsperado, ResultadosEsperadoCollection)
	End Class
End Namespace
