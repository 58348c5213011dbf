Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaMatriculaNotasIntercalareCollection
		Inherits ActiveList(Of LinhaMatriculaNotasIntercalare, LinhaMatriculaNotasIntercalareCollection)
	End Class
End Namespace
