Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaCollection
		Inherits ActiveList(Of Matricula, MatriculaCollection)
	End Class
End Namespace
