Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class SituacaoMatriculaCollection
		Inherits ActiveList(Of SituacaoMatricula, SituacaoMatriculaCollection)
	End Class
End Namespace
