Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatriculaAlunoCEFECTCollection
		Inherits ActiveList(Of MatriculaAlunoCEFECT, MatriculaAlunoCEFECTCollection)
	End Class
End Namespace
