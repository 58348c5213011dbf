Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DisciplinaTurmaMISICollection
		Inherits ActiveList(Of DisciplinaTurmaMISI, DisciplinaTurmaMISICollection)
	End Class
End Namespace
