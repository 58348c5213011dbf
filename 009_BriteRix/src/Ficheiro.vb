''' <summary>
''' Holds a file's Guid text, name, caption and raw bytes.
''' </summary>
Public Class Ficheiro

    Public Property Guid As String

    Public Property Nome As String

    Public Property Legenda As String

    Public Property File As Byte()

End Class
