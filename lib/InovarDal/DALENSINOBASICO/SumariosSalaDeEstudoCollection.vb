Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumariosSalaDeEstudoCollection
		Inherits ActiveList(Of SumariosSalaDeEstudo, SumariosSalaDeEstudoCollection)
	End Class
End Namespace
