Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class CargaHorariaProfessorCollection
		Inherits ActiveList(Of CargaHorariaProfessor, CargaHorariaProfessorCollection)
	End Class
End Namespace
