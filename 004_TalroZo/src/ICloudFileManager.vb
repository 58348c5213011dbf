Public Interface ICloudFileManager
    ''' <summary> Recebe uma 'fileName' e devolve @file </summary>
    Function GetFile(fileName As String) As Byte()

    ''' <summary>
    ''' The result wraps a FileIdentity in a ValidationResult, so callers check it before using
    ''' the identity.
    ''' </summary>
    Function SaveFile(file As Byte(), fileName As String) As ValidationResult(Of FileIdentity)

    Function DeleteFile(fileName As String, fileId As String) As Boolean

End Interface
