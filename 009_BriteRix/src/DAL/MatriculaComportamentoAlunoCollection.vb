Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class MatriculaComportamentoAlunoCollection
		Inherits ActiveList(Of MatriculaComportamentoAluno, MatriculaComportamentoAlunoCollection)
	End Class
End Namespace
