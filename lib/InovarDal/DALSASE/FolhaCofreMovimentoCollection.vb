Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class FolhaCofreMovimentoCollection
		Inherits ActiveList(Of FolhaCofreMovimento, FolhaCofreMovimentoCollection)
	End Class
End Namespace
