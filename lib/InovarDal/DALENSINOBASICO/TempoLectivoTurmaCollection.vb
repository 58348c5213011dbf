Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class TempoLectivoTurmaCollection
		Inherits ActiveList(Of TempoLectivoTurma, TempoLectivoTurmaCollection)
	End Class
End Namespace
