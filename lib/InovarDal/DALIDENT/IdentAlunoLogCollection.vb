Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class IdentAlunoLogCollection
		Inherits ActiveList(Of IdentAlunoLog, IdentAlunoLogCollection)
	End Class
End Namespace
