Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class CalendarioReunioesOrdemTrabalhoProfissionalCollection
		Inherits ActiveList(Of CalendarioReunioesOrdemTrabalhoProfissional, CalendarioReunioesOrdemTrabalhoProfissionalCollection)
	End Class
End Namespace
