Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RenovacaoMatricula9anoCollection
		Inherits ActiveList(Of RenovacaoMatricula9ano, RenovacaoMatricula9anoCollection)
	End Class
End Namespace
