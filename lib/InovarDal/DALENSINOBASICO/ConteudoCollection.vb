Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ConteudoCollection
		Inherits ActiveList(Of Conteudo, ConteudoCollection)
	End Class
End Namespace
