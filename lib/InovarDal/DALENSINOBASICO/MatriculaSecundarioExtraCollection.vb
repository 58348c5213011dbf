Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaSecundarioExtraCollection
		Inherits ActiveList(Of MatriculaSecundarioExtra, MatriculaSecundarioExtraCollection)
	End Class
End Namespace
