Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class DisciplinaCollection
		Inherits ActiveList(Of Disciplina, DisciplinaCollection)
	End Class
End Namespace
