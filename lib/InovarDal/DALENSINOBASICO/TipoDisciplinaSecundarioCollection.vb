Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class TipoDisciplinaSecundarioCollection
		Inherits ActiveList(Of TipoDisciplinaSecundario, TipoDisciplinaSecundarioCollection)
	End Class
End Namespace
