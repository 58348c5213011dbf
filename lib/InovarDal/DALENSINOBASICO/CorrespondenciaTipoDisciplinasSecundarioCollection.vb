Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class CorrespondenciaTipoDisciplinasSecundarioCollection
		Inherits ActiveList(Of CorrespondenciaTipoDisciplinasSecundario, CorrespondenciaTipoDisciplinasSecundarioCollection)
	End Class
End Namespace
