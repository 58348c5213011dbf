Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DisciplinasOfertaEscolaCollection
		Inherits ActiveList(Of DisciplinasOfertaEscola, DisciplinasOfertaEscolaCollection)
	End Class
End Namespace
