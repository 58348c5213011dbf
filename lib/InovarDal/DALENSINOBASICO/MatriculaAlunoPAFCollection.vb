Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaAlunoPAFCollection
		Inherits ActiveList(Of MatriculaAlunoPAF, MatriculaAlunoPAFCollection)
	End Class
End Namespace
