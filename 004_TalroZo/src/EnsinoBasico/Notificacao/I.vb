' Contract for notifications: GetUnreadedNotificationsIDSentToMe returns IDs that GetNotifications
' accepts as input, and SetReaded marks one as read.
Namespace EnsinoBasico.Notificacao
	Public Interface I

		Function GetUnreadedNotificationsIDSentToMe(id As Integer) As List(Of Integer)
		Function GetNotifications(ids As List(Of Integer)) As IEnumerable(Of DTO.NotificacaoParaReceptor)
		Sub SetReaded(receptorID As Integer, fk As Integer)

	End Interface

End Namespace
