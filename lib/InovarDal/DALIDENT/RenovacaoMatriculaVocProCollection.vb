Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class RenovacaoMatriculaVocProCollection
		Inherits ActiveList(Of RenovacaoMatriculaVocPro, RenovacaoMatriculaVocProCollection)
	End Class
End Namespace
