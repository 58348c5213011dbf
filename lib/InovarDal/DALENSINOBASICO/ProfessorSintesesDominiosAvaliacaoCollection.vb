Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorSintesesDominiosAvaliacaoCollection
		Inherits ActiveList(Of ProfessorSintesesDominiosAvaliacao, ProfessorSintesesDominiosAvaliacaoCollection)
	End Class
End Namespace
