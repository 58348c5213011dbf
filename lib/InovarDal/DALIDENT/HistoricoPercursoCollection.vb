Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HistoricoPercursoCollection
		Inherits ActiveList(Of HistoricoPercurso, HistoricoPercursoCollection)
	End Class
End Namespace
