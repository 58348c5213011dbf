Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class DisciplinasMISICollection
		Inherits ActiveList(Of DisciplinasMISI, DisciplinasMISICollection)
	End Class
End Namespace
