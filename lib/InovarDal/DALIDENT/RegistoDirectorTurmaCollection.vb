Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class RegistoDirectorTurmaCollection
		Inherits ActiveList(Of RegistoDirectorTurma, RegistoDirectorTurmaCollection)
	End Class
End Namespace
