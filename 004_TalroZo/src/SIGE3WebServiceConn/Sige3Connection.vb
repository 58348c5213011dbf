' Hands out cached SOAP clients for the SIGE3 web service: one for OpenConnection and a separate
' one for OpenConnectionMunicipio. Both are kept in shared fields, so every instance of the class
' gets the same client. A client is reused until ten minutes after its timer was last reset, and
' is then closed and rebuilt. Each open call adds an HTTP token header to requests sent on the
' client's channel. The close methods release a client through CloseClient.
Imports System.Security.Permissions
Imports MilaLia.Shared.SQL
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Namespace SIGE3WebServiceConn
	Public Class Sige3Connection

        Private Shared wsS3 As Sige3ws36.SIGE3WebServiceSoapClient = Nothing
		Private Shared wsS3OpenConnectionTime As DateTime = Nothing
		Public Function OpenConnection(ByVal URL As String) As Sige3ws36.SIGE3WebServiceSoapClient
			If Trim(URL) = "" Then Return Nothing

			Dim varMinDif As Long = 0

			' A Nothing DateTime is its minimum value, so the first call starts the timer now and
			' gets a difference of 0. If the timer started at 09:00 and the call comes at 09:12,
			' the difference is 12, which resets the timer and forces a new client.
			If wsS3OpenConnectionTime = Nothing Then wsS3OpenConnectionTime = Now
			varMinDif = DateDiff(DateInterval.Minute, wsS3OpenConnectionTime, Now)
			If varMinDif >= 10 Then wsS3OpenConnectionTime = Now

			' The URL is applied only when a client is built, so a reused client keeps its first
			' address even if a different URL is passed.
			If wsS3 Is Nothing OrElse varMinDif >= 10 Then
                CloseClient(wsS3)
                wsS3 = New Sige3ws36.SIGE3WebServiceSoapClient
                wsS3.Endpoint.Address = New EndpointAddress(URL)
			End If

			Dim passe As String = "<password>"
			Dim utilizador As String = "wsuser"

			Try
				If URL.StartsWith("https", StringComparison.OrdinalIgnoreCase) Then
                    CType(wsS3.Endpoint.Binding, BasicHttpBinding).Security.Mode = BasicHttpSecurityMode.Transport
                End If
                ' The scope makes this client's channel the current operation context, so the
                ' header added through OperationContext.Current goes on requests sent on that
                ' channel.
                Dim scope = New OperationContextScope(wsS3.InnerChannel)
                Dim property_ = New HttpRequestMessageProperty
                property_.Headers.Item("token") = SigeAutentication.GenerateToken(utilizador, passe)
                OperationContext.Current.OutgoingMessageProperties.Add(HttpRequestMessageProperty.Name, property_)
            Catch ex As Exception
                CloseClient(wsS3)
                wsS3 = New Sige3ws36.SIGE3WebServiceSoapClient
				wsS3.Endpoint.Address = New EndpointAddress(URL)
			End Try

			Return wsS3
		End Function

		Private Shared wsS3_Mun As Sige3ws36.SIGE3WebServiceSoapClient = Nothing
		Private Shared wsS3OpenConnectionTime_Mun As DateTime = Nothing
		''' <summary>
		''' Same steps as OpenConnection, but with its own client and timer, so neither method
		''' expires or closes the other's client.
		''' </summary>
		Public Function OpenConnectionMunicipio(ByVal URL As String) As Sige3ws36.SIGE3WebServiceSoapClient
			If Trim(URL) = "" Then Return Nothing

			Dim varMinDif As Long = 0

			If wsS3OpenConnectionTime_Mun = Nothing Then wsS3OpenConnectionTime_Mun = Now
			varMinDif = DateDiff(DateInterval.Minute, wsS3OpenConnectionTime_Mun, Now)
			If varMinDif >= 10 Then wsS3OpenConnectionTime_Mun = Now

			If wsS3_Mun Is Nothing OrElse varMinDif >= 10 Then
                CloseClient(wsS3_Mun)
                wsS3_Mun = New Sige3ws36.SIGE3WebServiceSoapClient
                wsS3_Mun.Endpoint.Address = New EndpointAddress(URL)
			End If

            Dim passe As String = "<password>"
            Dim utilizador As String = "wsuser"

            Try
                If URL.StartsWith("https", StringComparison.OrdinalIgnoreCase) Then
                    CType(wsS3_Mun.Endpoint.Binding, BasicHttpBinding).Security.Mode = BasicHttpSecurityMode.Transport
                End If
                Dim scope = New OperationContextScope(wsS3_Mun.InnerChannel)
                Dim property_ = New HttpRequestMessageProperty
                property_.Headers.Item("token") = SigeAutentication.GenerateToken(utilizador, passe)
                OperationContext.Current.OutgoingMessageProperties.Add(HttpRequestMessageProperty.Name, property_)
            Catch ex As Exception
                CloseClient(wsS3_Mun)
                wsS3_Mun = New Sige3ws36.SIGE3WebServiceSoapClient
                wsS3_Mun.Endpoint.Address = New EndpointAddress(URL)
            End Try

			Return wsS3_Mun
		End Function

		''' <summary>
		''' The timer is not reset here; the field being Nothing is enough to make the next
		''' OpenConnection build a new client.
		''' </summary>
		Public Sub CloseConnection()
            CloseClient(wsS3)
            If wsS3 IsNot Nothing Then wsS3 = Nothing
		End Sub
		Public Sub CloseConnection_Mun()
            CloseClient(wsS3_Mun)
            If wsS3_Mun IsNot Nothing Then wsS3_Mun = Nothing
        End Sub
		''' <summary>
		''' Close shuts the channel down gracefully; when Close throws, as it does on a faulted
		''' channel, Abort tears the channel down instead.
		''' </summary>
		Private Shared Sub CloseClient(ByVal client As Sige3ws36.SIGE3WebServiceSoapClient)
			If client Is Nothing Then Return
			Try
				client.Close()
			Catch
				client.Abort()
			End Try
		End Sub
	End Class
End Namespace
