Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MonitorizacaoCrecheCollection
		Inherits ActiveList(Of MonitorizacaoCreche, MonitorizacaoCrecheCollection)
	End Class
End Namespace
