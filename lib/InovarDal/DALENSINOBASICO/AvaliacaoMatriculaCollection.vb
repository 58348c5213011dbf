Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AvaliacaoMatriculaCollection
		Inherits ActiveList(Of AvaliacaoMatricula, AvaliacaoMatriculaCollection)
	End Class
End Namespace
