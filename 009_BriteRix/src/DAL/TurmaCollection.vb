Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class TurmaCollection
		Inherits ActiveList(Of Turma, TurmaCollection)
	End Class
End Namespace
