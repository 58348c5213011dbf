Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AvaliacaoMatriculaTurmaCollection
		Inherits ActiveList(Of AvaliacaoMatriculaTurma, AvaliacaoMatriculaTurmaCollection)
	End Class
End Namespace
