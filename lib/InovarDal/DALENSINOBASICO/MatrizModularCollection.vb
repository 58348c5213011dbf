Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatrizModularCollection
		Inherits ActiveList(Of MatrizModular, MatrizModularCollection)
	End Class
End Namespace
