Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class GrupoAulasConjuntasModuloCollection
		Inherits ActiveList(Of GrupoAulasConjuntasModulo, GrupoAulasConjuntasModuloCollection)
	End Class
End Namespace
