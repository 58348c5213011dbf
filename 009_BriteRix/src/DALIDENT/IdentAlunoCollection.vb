Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class IdentAlunoCollection
		Inherits ActiveList(Of IdentAluno, IdentAlunoCollection)
	End Class
End Namespace
