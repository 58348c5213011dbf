Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class CalendarioReunioesOrdemTrabalhoCollection
		Inherits ActiveList(Of CalendarioReunioesOrdemTrabalho, CalendarioReunioesOrdemTrabalhoCollection)
	End Class
End Namespace
