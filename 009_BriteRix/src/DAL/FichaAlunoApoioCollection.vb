Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class FichaAlunoApoioCollection
		Inherits ActiveList(Of FichaAlunoApoio, FichaAlunoApoioCollection)
	End Class
End Namespace
