Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumariosFaltaSalaDeEstudoCollection
		Inherits ActiveList(Of SumariosFaltaSalaDeEstudo, SumariosFaltaSalaDeEstudoCollection)
	End Class
End Namespace
