Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class TurmaCollection
		Inherits ActiveList(Of Turma, TurmaCollection)
	End Class
End Namespace
