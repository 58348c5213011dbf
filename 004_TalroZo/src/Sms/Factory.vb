Namespace Sms

    ''' <summary>
    ''' Gives the SMS provider that sends the school's messages. The providers' clients (one per
    ''' ProvidersEnum value) are not part of this code: a host that has one sets ActiveProvider, and
    ''' without it no message is sent.
    ''' </summary>
    Public NotInheritable Class Factory

        Public Shared Property ActiveProvider As ISendSms

        ''' <summary>The active provider, or Nothing when none is set.</summary>
        Public Shared Function GetActiveProvider() As ISendSms
            Return ActiveProvider
        End Function

    End Class

End Namespace
