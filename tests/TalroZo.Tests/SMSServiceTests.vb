Imports System.Collections.Generic

''' <summary>
''' How SMSService splits a message, seen through a provider that records each text and refuses
''' it, so the first send also ends the run.
''' </summary>
Public Class SMSServiceTests

    ''' <summary>
    ''' A stub provider that keeps each message it is handed, so the test can see how EnviaSMS split
    ''' the text.
    ''' </summary>
    Private Class ProviderQueRecusa
        Implements Sms.ISendSms

        Public ReadOnly Enviadas As New List(Of String)

        Public ReadOnly Property ServiceName As String Implements Sms.ISendSms.ServiceName
            Get
                Return "teste"
            End Get
        End Property

        Public Sub SaveConfiguration(datahash As Dictionary(Of String, String)) Implements Sms.ISendSms.SaveConfiguration
        End Sub

        Public Function LoadConfiguration() As Dictionary(Of String, String) Implements Sms.ISendSms.LoadConfiguration
            Return New Dictionary(Of String, String)
        End Function

        Public Function Send(toNumber As String, sms As String) As Boolean Implements Sms.ISendSms.Send
            Enviadas.Add(sms)
            ' Answering False is what turns the first send into a failed result.
            Return False
        End Function
    End Class

    <Fact>
    Public Sub ALongFirstLineGoesOutWithTheHeaderAndNoHeaderOnlyMessageBeforeIt()
        ' ActiveProvider is shared static state, so the current one is saved here and put back in
        ' Finally.
        Dim antes = Sms.Factory.ActiveProvider
        Dim provider As New ProviderQueRecusa
        Sms.Factory.ActiveProvider = provider
        Try
            ' 155 characters plus the 7-character header make 162. They are expected to go out as
            ' one message, with no header-only message sent before it.
            Dim linha = New String("x"c, 155)
            Dim r = New SMSs.SMSService().EnviaSMS("912345678", "Aviso: ", New List(Of String) From {linha})

            ' The refused send comes back as Success False.
            Assert.False(r.Success)
            Assert.Equal({"Aviso: " & linha}, provider.Enviadas)
        Finally
            Sms.Factory.ActiveProvider = antes
        End Try
    End Sub

End Class
