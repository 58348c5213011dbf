Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AlunosDisciplinaProfessorCollection
		Inherits ActiveList(Of AlunosDisciplinaProfessor, AlunosDisciplinaProfessorCollection)
	End Class
End Namespace
