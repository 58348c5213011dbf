' Numbers the SMS providers and declares two provider contracts: one checks a login, key and
' sender before activation and returns a string, the other names the service, stores string
' settings and sends a message.
Imports System.ComponentModel

Namespace Sms

    Public Enum ProvidersEnum

        ''' <summary>
        ''' Display text is given here because an identifier cannot start with a digit; numbering
        ''' starts at 1, so the default value 0 names no provider.
        ''' </summary>
        <Description("12Voip")>
        TwelveVoip = 1

        SmartVoip = 2

        VoipWise = 3

        SmsMail = 4

        I9 = 5

        SmsEZ4U = 6

        SmsWau = 7

        SmsPro = 8

        SmsG9Telecom = 9

        SmsExpressAltice = 10

        SmsVoiceTrading = 11

        MessagingPRO = 12

    End Enum

    Public Interface ISmsValidavel

        Function ValidarParaAtivar(login As String, apiKey As String, remetente As String) As String

    End Interface

    Public Interface ISendSms

        ReadOnly Property ServiceName As String

        Sub SaveConfiguration(datahash As Dictionary(Of String, String))

        Function LoadConfiguration() As Dictionary(Of String, String)

        Function Send(toNumber As String, sms As String) As Boolean

    End Interface

End Namespace
