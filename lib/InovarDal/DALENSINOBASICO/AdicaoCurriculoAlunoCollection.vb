Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AdicaoCurriculoAlunoCollection
		Inherits ActiveList(Of AdicaoCurriculoAluno, AdicaoCurriculoAlunoCollection)
	End Class
End Namespace
