Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class OfertaProfessorCollection
		Inherits ActiveList(Of OfertaProfessor, OfertaProfessorCollection)
	End Class
End Namespace
