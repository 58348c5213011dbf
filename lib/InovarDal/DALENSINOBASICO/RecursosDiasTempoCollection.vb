Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RecursosDiasTempoCollection
		Inherits ActiveList(Of RecursosDiasTempo, RecursosDiasTempoCollection)
	End Class
End Namespace
