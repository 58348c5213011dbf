Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class GrupoAulasConjuntaCollection
		Inherits ActiveList(Of GrupoAulasConjunta, GrupoAulasConjuntaCollection)
	End Class
End Namespace
