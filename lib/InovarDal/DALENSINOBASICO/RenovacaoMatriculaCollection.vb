Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class RenovacaoMatriculaCollection
		Inherits ActiveList(Of RenovacaoMatricula, RenovacaoMatriculaCollection)
	End Class
End Namespace
