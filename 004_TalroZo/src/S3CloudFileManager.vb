' Stores, reads and deletes byte arrays as objects in one S3 bucket through the AWS SDK, using the
' file name as the object key. Each public method builds a short-lived client from the shared
' S3Config and blocks on the SDK's async call, so callers stay synchronous. SaveFile and
' DeleteFile turn failures into a not-valid result or False, while GetFile lets exceptions reach
' the caller.
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon.Runtime
Imports System.IO

Public Class S3CloudFileManager
    Implements ICloudFileManager

    Public Class S3Config
        Public Property AccessKey As String
        Public Property SecretKey As String
        Public Property BucketName As String
        Public Property ServiceUrl As String

        Public Property Timeout As TimeSpan?

    End Class

    ''' <summary>
    ''' Shared by every call; CreateClient reads credentials, endpoint and timeout from it, and each
    ''' request reads the bucket name.
    ''' </summary>
    Private ReadOnly _config As S3Config

    Public Sub New(config As S3Config)
        _config = config
    End Sub

    Public Function GetFile(fileName As String) As Byte() Implements ICloudFileManager.GetFile
        ' A blank name returns Nothing without contacting S3; any SDK failure, such as a missing
        ' key, throws to the caller.
        If String.IsNullOrWhiteSpace(fileName) Then
            Return Nothing
        End If

        Using client = CreateClient()
            Dim request = New GetObjectRequest With {
                .BucketName = _config.BucketName,
                .Key = fileName
            }

            Using response = client.GetObjectAsync(request).GetAwaiter().GetResult()
                Using ms = New MemoryStream()
                    response.ResponseStream.CopyTo(ms)
                    Return ms.ToArray()
                End Using
            End Using
        End Using
    End Function

    Public Function SaveFile(file As Byte(), fileName As String) As ValidationResult(Of FileIdentity) Implements ICloudFileManager.SaveFile
        If file Is Nothing OrElse String.IsNullOrWhiteSpace(fileName) Then Return TalroZo.ValidationResult(Of FileIdentity).NotValidResult("", Nothing)

        Try

            Using client = CreateClient()
                ' The stream must outlive PutObjectAsync, which reads from it, so the call sits
                ' inside this Using.
                Using ms = New MemoryStream(file)
                    Dim request = New PutObjectRequest() With {
                    .BucketName = _config.BucketName,
                    .Key = fileName,
                    .InputStream = ms,
                    .ContentType = "application/octet-stream"
                }

                    Dim response = client.PutObjectAsync(request).GetAwaiter().GetResult()

                    Dim result = New FileIdentity With {
                    .fileId = response.ETag.Trim(""""c),
                    .fileName = fileName
                }
                    Return ValidationResult(Of FileIdentity).ValidResult(result)
                End Using
            End Using

        Catch ex As Exception
            Return ValidationResult(Of FileIdentity).NotValidResult(ex.Message, Nothing)
        End Try
    End Function

    Public Function DeleteFile(fileName As String, fileId As String) As Boolean Implements ICloudFileManager.DeleteFile
        If String.IsNullOrWhiteSpace(fileName) Then
            Return False
        End If

        Try

            Using client = CreateClient()
                Dim request = New DeleteObjectRequest() With {
                .BucketName = _config.BucketName,
                .Key = fileName
            }

                ' Success means only that no exception was thrown; any failure becomes False.
                client.DeleteObjectAsync(request).GetAwaiter().GetResult()

                Return True
            End Using

        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function CreateClient(Optional ByVal timeout As TimeSpan? = Nothing) As AmazonS3Client
        Dim credentials = New BasicAWSCredentials(_config.AccessKey, _config.SecretKey)
        Dim config = New AmazonS3Config() With {
            .ServiceURL = _config.ServiceUrl,
            .ForcePathStyle = True
        }

        ' An explicit timeout wins over the configured one; when both are Nothing the SDK default
        ' stays.
        Dim t = If(timeout, _config.Timeout)
        If t.HasValue Then
            config.Timeout = t.Value
        End If

        Return New AmazonS3Client(credentials, config)
    End Function

End Class
