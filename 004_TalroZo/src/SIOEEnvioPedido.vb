''' <summary>
''' Carries the inputs for one send request as settable properties, with no logic or validation, so
''' every value is used exactly as the caller assigns it.
''' </summary>
Public Class SIOEEnvioPedido
    Public Property Ano As Integer
    Public Property Mes As Integer
    Public Property IdEscola As Integer
    Public Property ClientKey As String
    Public Property Enviar As Boolean
    Public Property NIFs As String
    Public Property PastaPacotes As String
    Public Property VersaoPrograma As String
    Public Property Utilizador As String
    Public Property EnderecoTeste As String
End Class
