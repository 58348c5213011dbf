''' <summary>
''' Holds one file attached to a disciplinary record, with its content, name and description.
''' </summary>
Public Class FicheirosRegistoDisciplinar
    Public Property ID As String
    Public Property IDFile As String
    Public Property IDLigacao As Integer
    Public Property File As Byte()
    Public Property FileNAme As String
    Public Property Description As String
End Class
