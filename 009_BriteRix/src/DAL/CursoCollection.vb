Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class CursoCollection
		Inherits ActiveList(Of Curso, CursoCollection)
	End Class
End Namespace
