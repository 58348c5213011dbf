Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DificuldadeCollection
		Inherits ActiveList(Of Dificuldade, DificuldadeCollection)
	End Class
End Namespace
