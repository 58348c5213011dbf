Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class FicheirosPortfolioAlunoCollection
		Inherits ActiveList(Of FicheirosPortfolioAluno, FicheirosPortfolioAlunoCollection)
	End Class
End Namespace
