''' <summary>
''' Where a file kept by an ICloudFileManager stands: the name it was saved under and the id the
''' store gave it.
''' </summary>
Public Class FileIdentity
    Public Property fileId As String
    Public Property fileName As String
End Class
