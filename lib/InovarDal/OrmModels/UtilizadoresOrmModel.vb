Namespace UtilizadoresOrmModel

    ''' <summary>A user's second authentication factor.</summary>
    Public Class UtilizadorMfa
        Inherits OrmBaseWithStatus

        Public Property FK_Utilizador As Integer
        Public Property IsEnabled As Boolean
        ''' <summary>How the code reaches the user ("Email", an authenticator app, ...).</summary>
        Public Property MetodoMfa As String
        Public Property SecretKey As String
        Public Property EncryptionKey As String
        Public Property ActivatedAt As Date?
        Public Property LastUsedAt As Date?
    End Class

    ''' <summary>A profile whose users must use the second factor.</summary>
    Public Class MfaPerfilObrigatorio
        Inherits OrmBase

        Public Property IdPerfil As Integer
        Public Property IsObrigatorio As Boolean
    End Class

    ''' <summary>An event of a user's second factor.</summary>
    Public Class UtilizadorMfaLog
        Inherits OrmBaseWithStatus

        Public Property FK_Utilizador As Integer
        Public Property FK_Perfil As Integer
        ''' <summary>What happened ("DecisaoGlobal", ...).</summary>
        Public Property EventType As String
        Public Property Success As Boolean
        Public Property IpAddress As String
        Public Property UserAgent As String
        Public Property Notes As String
        Public Property LogDate As Date
    End Class

    ''' <summary>A user let off the second factor.</summary>
    Public Class UtilizadorMfaExcecao
        Inherits OrmBaseWithStatus

        Public Property FK_Utilizador As Integer
        Public Property DataExpiracao As Date
        Public Property Motivo As String
        Public Property ConcedidoPor As String
    End Class

    ''' <summary>A profile of an application, as offered for the second-factor settings.</summary>
    Public Class PerfilInfo
        Public Property Id As Integer
        Public Property Nome As String
    End Class

End Namespace
