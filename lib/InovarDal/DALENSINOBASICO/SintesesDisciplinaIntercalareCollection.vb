Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SintesesDisciplinaIntercalareCollection
		Inherits ActiveList(Of SintesesDisciplinaIntercalare, SintesesDisciplinaIntercalareCollection)
	End Class
End Namespace
