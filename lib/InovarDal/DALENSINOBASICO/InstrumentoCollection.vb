Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class InstrumentoCollection
		Inherits ActiveList(Of Instrumento, InstrumentoCollection)
	End Class
End Namespace
