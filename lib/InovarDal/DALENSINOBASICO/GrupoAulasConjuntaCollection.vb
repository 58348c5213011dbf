Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class GrupoAulasConjuntaCollection
		Inherits ActiveList(Of GrupoAulasConjunta, GrupoAulasConjuntaCollection)
	End Class
End Namespace
