Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ConfiguracaoTitulosProgramaCollection
		Inherits ActiveList(Of ConfiguracaoTitulosPrograma, ConfiguracaoTitulosProgramaCollection)
	End Class
End Namespace
