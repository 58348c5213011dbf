Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class MatriculaCollection
		Inherits ActiveList(Of Matricula, MatriculaCollection)
	End Class
End Namespace
