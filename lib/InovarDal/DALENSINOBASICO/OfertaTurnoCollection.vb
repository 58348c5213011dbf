Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class OfertaTurnoCollection
		Inherits ActiveList(Of OfertaTurno, OfertaTurnoCollection)
	End Class
End Namespace
