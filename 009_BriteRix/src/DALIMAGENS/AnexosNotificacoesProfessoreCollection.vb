Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class AnexosNotificacoesProfessoreCollection
		Inherits ActiveList(Of AnexosNotificacoesProfessore, AnexosNotificacoesProfessoreCollection)
	End Class
End Namespace
