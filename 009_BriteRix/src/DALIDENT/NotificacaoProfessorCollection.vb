Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class NotificacaoProfessorCollection
		Inherits ActiveList(Of NotificacaoProfessor, NotificacaoProfessorCollection)
	End Class
End Namespace
