''' <summary>
''' Holds one field's name, value and code as three text properties.
''' </summary>
Public Class SIOEConversaoCampo
    Public Property Campo As String
    Public Property Valor As String
    Public Property Codigo As String
End Class
