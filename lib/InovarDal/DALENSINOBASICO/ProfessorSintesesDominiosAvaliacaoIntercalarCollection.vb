Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorSintesesDominiosAvaliacaoIntercalarCollection
		Inherits ActiveList(Of ProfessorSintesesDominiosAvaliacaoIntercalar, ProfessorSintesesDominiosAvaliacaoIntercalarCollection)
	End Class
End Namespace
