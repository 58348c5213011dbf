Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class BlocoCollection
		Inherits ActiveList(Of Bloco, BlocoCollection)
	End Class
End Namespace
