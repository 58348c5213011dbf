''' <summary>
''' A message type on the MessageBase base class that adds no members of its own; its constructor
''' passes the source string straight to the base constructor.
''' </summary>
Public Class BusEmailsEnviados
    Inherits MilaLia.Core.Bus.MessageBase

    Public Sub New(ByVal source As String)
        MyBase.New(source)
    End Sub

End Class
