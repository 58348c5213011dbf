Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorSintesesAvaliacaoCollection
		Inherits ActiveList(Of ProfessorSintesesAvaliacao, ProfessorSintesesAvaliacaoCollection)
	End Class
End Namespace
