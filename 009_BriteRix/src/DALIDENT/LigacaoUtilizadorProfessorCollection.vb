Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class LigacaoUtilizadorProfessorCollection
		Inherits ActiveList(Of LigacaoUtilizadorProfessor, LigacaoUtilizadorProfessorCollection)
	End Class
End Namespace
