Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaAlunoPAFJuriCollection
		Inherits ActiveList(Of MatriculaAlunoPAFJuri, MatriculaAlunoPAFJuriCollection)
	End Class
End Namespace
