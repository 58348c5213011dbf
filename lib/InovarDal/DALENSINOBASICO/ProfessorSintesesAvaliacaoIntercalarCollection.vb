Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorSintesesAvaliacaoIntercalarCollection
		Inherits ActiveList(Of ProfessorSintesesAvaliacaoIntercalar, ProfessorSintesesAvaliacaoIntercalarCollection)
	End Class
End Namespace
