Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AreaParametroCurriculoDisciplinaCollection
		Inherits ActiveList(Of AreaParametroCurriculoDisciplina, AreaParametroCurriculoDisciplinaCollection)
	End Class
End Namespace
