Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DisciplinasSecundarioOfertaEscolaCollection
		Inherits ActiveList(Of DisciplinasSecundarioOfertaEscola, DisciplinasSecundarioOfertaEscolaCollection)
	End Class
End Namespace
