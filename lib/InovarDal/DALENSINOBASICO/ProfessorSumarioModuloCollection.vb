Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class ProfessorSumarioModuloCollection
		Inherits ActiveList(Of ProfessorSumarioModulo, ProfessorSumarioModuloCollection)
	End Class
End Namespace
