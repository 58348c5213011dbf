Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ParametroCurriculoDisciplinaAnoEscolarCollection
		Inherits ActiveList(Of ParametroCurriculoDisciplinaAnoEscolar, ParametroCurriculoDisciplinaAnoEscolarCollection)
	End Class
End Namespace
