Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LinhaCompCurricularCollection
		Inherits ActiveList(Of LinhaCompCurricular, LinhaCompCurricularCollection)
	End Class
End Namespace
