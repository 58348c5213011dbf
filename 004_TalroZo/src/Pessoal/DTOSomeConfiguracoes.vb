' Holds SMTP mail settings and settings for communicating absences as one object. The constructor
' takes all nine values by position and stores each in the matching public property, which callers
' can still read or overwrite afterwards; no validation or conversion happens here.
Namespace Pessoal
Public Class DTOSomeConfiguracoes
    Public Property _ConfigEmailSMTP As String
    Public Property _ConfigEmailLoginSMTP As String
    Public Property _ConfigEmailPasswSMTP As String
    ''' <summary>
    ''' The port is kept as text, and nothing here checks that it is numeric.
    ''' </summary>
    Public Property _ConfigEmailPortaSMTP As String
    Public Property _configEmailSSL As Boolean
    Public Property _ConfigEmailRemententeAlternativo As String
    Public Property _ConfigEmailsParaComunicacaoFaltas As String
    Public Property _ConfigComunFaltasFluxoGestorSuperv As Boolean
    Public Property _ConfEmailResponderPara As String

    ''' <summary>
    ''' Most parameters are Strings in a fixed order, so swapping two at a call site still compiles
    ''' and stores values in the wrong properties.
    ''' </summary>
    Public Sub New(ConfigEmailSMTP As String, ConfigEmailLoginSMTP As String, ConfigEmailPasswSMTP As String, ConfigEmailPortaSMTP As String, configEmailSSL As Boolean, ConfigEmailRemententeAlternativo As String, ConfigEmailsParaComunicacaoFaltas As String, ConfigComunFaltasFluxoGestorSuperv As Boolean, ConfEmailResponderPara As String)
        _ConfigEmailSMTP = ConfigEmailSMTP
        _ConfigEmailLoginSMTP = ConfigEmailLoginSMTP
        _ConfigEmailPasswSMTP = ConfigEmailPasswSMTP
        _ConfigEmailPortaSMTP = ConfigEmailPortaSMTP
        _configEmailSSL = configEmailSSL
        _ConfigEmailRemententeAlternativo = ConfigEmailRemententeAlternativo
        _ConfigEmailsParaComunicacaoFaltas = ConfigEmailsParaComunicacaoFaltas
        _ConfigComunFaltasFluxoGestorSuperv = ConfigComunFaltasFluxoGestorSuperv
        _ConfEmailResponderPara = ConfEmailResponderPara
    End Sub

End Class
End Namespace
