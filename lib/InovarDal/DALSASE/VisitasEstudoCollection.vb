Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class VisitasEstudoCollection
		Inherits ActiveList(Of VisitasEstudo, VisitasEstudoCollection)
	End Class
End Namespace
