Namespace EB020
    ''' <summary>
    ''' A request made online: when it was made and the guardian's e-mail it came from.
    ''' </summary>
    Public Class PedidoConsulta
        Public Property Data As Date
        Public Property Email As String

        Public Sub New(data As Date, email As String)
            Me.Data = data
            Me.Email = email
        End Sub
    End Class
End Namespace
