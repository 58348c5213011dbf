Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaMatriculaNotasSecundarioCollection
		Inherits ActiveList(Of LinhaMatriculaNotasSecundario, LinhaMatriculaNotasSecundarioCollection)
	End Class
End Namespace
