Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class RelacaoUtilizadorExternoAlunoCollection
		Inherits ActiveList(Of RelacaoUtilizadorExternoAluno, RelacaoUtilizadorExternoAlunoCollection)
	End Class
End Namespace
