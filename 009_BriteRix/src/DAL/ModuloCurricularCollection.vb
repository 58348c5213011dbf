Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class ModuloCurricularCollection
		Inherits ActiveList(Of ModuloCurricular, ModuloCurricularCollection)
	End Class
End Namespace
