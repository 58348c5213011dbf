Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class LigacaoExameDisciplinaENECollection
		Inherits ActiveList(Of LigacaoExameDisciplinaENE, LigacaoExameDisciplinaENECollection)
	End Class
End Namespace
