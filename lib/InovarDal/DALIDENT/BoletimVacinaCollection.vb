Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class BoletimVacinaCollection
		Inherits ActiveList(Of BoletimVacina, BoletimVacinaCollection)
	End Class
End Namespace
