Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class MatriculaCollection
		Inherits ActiveList(Of Matricula, MatriculaCollection)
	End Class
End Namespace
