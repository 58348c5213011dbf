Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ExameTransicaoAlunoCollection
		Inherits ActiveList(Of ExameTransicaoAluno, ExameTransicaoAlunoCollection)
	End Class
End Namespace
