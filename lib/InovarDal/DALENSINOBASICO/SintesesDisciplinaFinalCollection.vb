Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SintesesDisciplinaFinalCollection
		Inherits ActiveList(Of SintesesDisciplinaFinal, SintesesDisciplinaFinalCollection)
	End Class
End Namespace
