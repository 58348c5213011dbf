Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class OfertaModuloProfessorCollection
		Inherits ActiveList(Of OfertaModuloProfessor, OfertaModuloProfessorCollection)
	End Class
End Namespace
