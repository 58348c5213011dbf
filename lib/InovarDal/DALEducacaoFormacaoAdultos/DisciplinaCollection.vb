Imports SubSonic

Namespace DALEducacaoFormacaoAdultos
	<Serializable()> _
	Public Partial Class DisciplinaCollection
		Inherits ActiveList(Of Disciplina, DisciplinaCollection)
	End Class
End Namespace
