Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaMatriculaNotaCollection
		Inherits ActiveList(Of LinhaMatriculaNota, LinhaMatriculaNotaCollection)
	End Class
End Namespace
