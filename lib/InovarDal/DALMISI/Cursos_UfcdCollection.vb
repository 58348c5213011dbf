Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Cursos_UfcdCollection
		Inherits ActiveList(Of Cursos_Ufcd, Cursos_UfcdCollection)
	End Class
End Namespace
