Imports System
Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Gateways
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Common.Resources
Imports System.Web
''' <summary>
''' Sends a byte array or a stream to the browser through a Visual WebGui gateway. Each instance
''' wraps its data in a DataComponent that answers the SendData action.
''' </summary>
Public Class DataGateway
    Inherits GatewayResourceHandle

    ''' <summary>
    ''' Defines a DataComponent class which contains attributes and operations.
    ''' </summary>
    Private Class DataComponent
        Inherits Component

        ''' <summary>
        ''' Holds the data.
        ''' </summary>
        Private data() As Byte

        ''' <summary>
        ''' Holds the content type.
        ''' </summary>
        Private contentType As String

        ''' <summary>
        ''' Creates a new DataComponent.
        ''' </summary>
        ''' <param name="bytes">A Byte array which represents the data.</param>
        ''' <param name="contentTypeStr">The content type.</param>
        Public Sub New(ByVal bytes() As Byte, ByVal contentTypeStr As String)
            Me.data = bytes
            Me.contentType = contentTypeStr
            'Register the current component the component's factory. This operation is required.
            'If this operation is not performed, the UnRegisterSelf operation must also not be performed.
            RegisterSelf()
        End Sub

        ''' <summary>
        ''' Creates a new DataComponent.
        ''' </summary>
        ''' <param name="dataStream">A Stream object of the data.</param>
        ''' <param name="contentTypeStr">The content type.</param>
        Public Sub New(ByVal dataStream As Stream, ByVal contentTypeStr As String)
            ' The whole stream is read into memory and closed here, so the caller must not use it
            ' afterwards.
            Me.data = GetStreamAsByteArray(dataStream)
            Me.contentType = contentTypeStr
            'Register the current component the component's factory. This operation is required.
            'If this operation is not performed, the UnRegisterSelf operation must also not be performed.
            RegisterSelf()
        End Sub

        ''' <summary>
        ''' Process a gateway request.
        ''' </summary>
        ''' <param name="objHttpContext">The HttpContext of the gateway session. The contex also holds the HttpRequest and HttpResponse.</param>
        ''' <param name="strAction">An action name. Each gateway can have several actions which will be handled by the same method. In addition, HTML Resources can have several actions defined for the specific Resource type. The action value can be: OnDeferredClientExecute, OnDeferredServerExecute, OnClick and/or other events defined by the resource.</param>
        ''' <returns>An IGatewayHandler object which will be rendered on the client that requested the current gateway. Add a return value as the last parameter in each action.</returns>
        Protected Overrides Function ProcessGatewayRequest(ByVal objHttpContext As System.Web.HttpContext, ByVal strAction As String) As Gizmox.WebGUI.Common.Interfaces.IGatewayHandler
            'Validates the SendData action.
            If strAction = "SendData" Then
                'Set the content type.
                objHttpContext.Response.ContentType = contentType
                'Writes the data to the HttpResponse's output stream.
                objHttpContext.Response.BinaryWrite(data)
                'Sends the buffered output to the client.
                objHttpContext.Response.Flush()
                ' Complete the request to avoid trailing data caused by framework postdata
                objHttpContext.ApplicationInstance.CompleteRequest()
            End If
            ' The response is written directly, so nothing is returned. Any action other than
            ' SendData writes nothing.
            Return Nothing
        End Function


        ''' <summary>
        ''' Converts the Stream object to an Byte array.
        ''' </summary>
        ''' <param name="dataStream">A Stream input object.</param>
        ''' <returns>a Byte array.</returns>
        Private Function GetStreamAsByteArray(ByVal dataStream As System.IO.Stream) As Byte()
            ' Convert.ToInt32 throws for streams longer than Int32.MaxValue bytes.
            Dim intLength As Integer = Convert.ToInt32(dataStream.Length)
            ' VB array bounds are upper indices, so intLength - 1 gives exactly intLength bytes.
            ' An empty stream yields a zero-length array.
            Dim bytArray(intLength - 1) As Byte
            ' The stream is rewound first, so bytes the caller already read are still sent. This
            ' needs a seekable stream.
            dataStream.Position = 0
            Dim intOffset As Integer = 0
            Dim intRead As Integer
            Do While intOffset < intLength
                intRead = dataStream.Read(bytArray, intOffset, intLength - intOffset)
                If intRead = 0 Then Exit Do
                intOffset += intRead
            Loop
            dataStream.Close()

            Return bytArray
        End Function

        ''' <summary>
        ''' Disposes all resources which where allocated by the current instance.
        ''' </summary>
        ''' <param name="disposing">Whether or not the call is made by the dispose operation or by the garbage collector.</param>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            'Unregister the current component.
            'The UnRegisterSelf method is optional. The dispose operation is irreversible.
            'The time line needed for creating and disposing the current component is:
            'RegisterSelf,UnRegisterSelf then Dispose.
            'If UnRegisterSelf is not invokes then Dispose must be invoked - for example:
            '@code RegisterSelf then Dispose. @endcode In other words, Dispose must be always invoked.
            UnRegisterSelf()
            MyBase.Dispose(disposing)
        End Sub

    End Class


    Public Sub New(ByVal imageData() As Byte, ByVal contentType As String)
        ' Both constructors bind the component to SendData, the only action ProcessGatewayRequest
        ' handles.
        MyBase.New(New GatewayReference(New DataComponent(imageData, contentType), "SendData"))
    End Sub

    ''' <summary>
    ''' Creates a new DataGateway.
    ''' </summary>
    ''' <param name="imageData">A Stream object of the data.</param>
    ''' <param name="contentType">The content type.</param>
    Public Sub New(ByVal imageData As Stream, ByVal contentType As String)
        MyBase.New(New GatewayReference(New DataComponent(imageData, contentType), "SendData"))
    End Sub

End Class
