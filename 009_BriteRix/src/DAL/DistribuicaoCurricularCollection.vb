Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class DistribuicaoCurricularCollection
		Inherits ActiveList(Of DistribuicaoCurricular, DistribuicaoCurricularCollection)
	End Class
End Namespace
