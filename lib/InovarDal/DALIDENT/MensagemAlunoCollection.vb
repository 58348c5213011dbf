Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class MensagemAlunoCollection
		Inherits ActiveList(Of MensagemAluno, MensagemAlunoCollection)
	End Class
End Namespace
