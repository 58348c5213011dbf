Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class OfertaCurricularCollection
		Inherits ActiveList(Of OfertaCurricular, OfertaCurricularCollection)
	End Class
End Namespace
