Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class MatrizCurricularCollection
		Inherits ActiveList(Of MatrizCurricular, MatrizCurricularCollection)
	End Class
End Namespace
