''' <summary>
''' Holds a file's raw bytes, name, description and three identifiers as plain settable properties.
''' </summary>
Public Class DTOFicheiroAcaoDisciplinar
    Public Property ID As String
    Public Property IDFile As String
    Public Property IDLigacao As Integer
    Public Property File As Byte()
    Public Property FileNAme As String
    Public Property Description As String
End Class
