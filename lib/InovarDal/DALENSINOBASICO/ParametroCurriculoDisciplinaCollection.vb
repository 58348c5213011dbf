Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ParametroCurriculoDisciplinaCollection
		Inherits ActiveList(Of ParametroCurriculoDisciplina, ParametroCurriculoDisciplinaCollection)
	End Class
End Namespace
