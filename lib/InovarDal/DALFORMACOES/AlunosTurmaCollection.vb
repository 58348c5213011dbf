Imports SubSonic

Namespace DALFORMACOES
	<Serializable()> _
	Public Partial Class AlunosTurmaCollection
		Inherits ActiveList(Of AlunosTurma, AlunosTurmaCollection)
	End Class
End Namespace
