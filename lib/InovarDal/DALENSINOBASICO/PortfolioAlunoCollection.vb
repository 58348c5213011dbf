Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class PortfolioAlunoCollection
		Inherits ActiveList(Of PortfolioAluno, PortfolioAlunoCollection)
	End Class
End Namespace
