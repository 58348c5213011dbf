Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class LinhaMatriculaCollection
		Inherits ActiveList(Of LinhaMatricula, LinhaMatriculaCollection)
	End Class
End Namespace
