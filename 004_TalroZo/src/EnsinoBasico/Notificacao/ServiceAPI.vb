' Gives each derived service its own notifications API client, created from the system name that
' the subclass supplies.
Imports MilaLia.Notificacoes

Namespace EnsinoBasico.Notificacao
    Public MustInherit Class ServiceAPI
        ''' <summary>
        ''' This runs while the base is constructed, so the SYSTEM_NAME override must not depend on
        ''' fields the derived class sets.
        ''' </summary>
        Friend API As New MilaLia.Notificacoes.API(SYSTEM_NAME)

        Protected MustOverride ReadOnly Property SYSTEM_NAME As String
    End Class
End Namespace
