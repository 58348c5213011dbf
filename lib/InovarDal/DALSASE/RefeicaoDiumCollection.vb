Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class RefeicaoDiumCollection
		Inherits ActiveList(Of RefeicaoDium, RefeicaoDiumCollection)
	End Class
End Namespace
