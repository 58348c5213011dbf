''' <summary>
''' Checks the file manager's input guards: saving with no bytes or a blank name gives an invalid
''' result with no object, reading an empty key gives Nothing, and deleting one gives False.
''' </summary>
Public Class S3CloudFileManagerTests

    Private Shared Function SemServidor() As S3CloudFileManager
        Return New S3CloudFileManager(New S3CloudFileManager.S3Config With {
            .AccessKey = "chave", .SecretKey = "segredo", .BucketName = "documentos", .ServiceUrl = "http://127.0.0.1:9"})
    End Function

    <Fact>
    Public Sub NothingGoesToTheBucketWithoutAFileAndItsName()
        Dim gestor = SemServidor()

        Dim semFicheiro = gestor.SaveFile(Nothing, "pauta.pdf")
        Assert.False(semFicheiro.IsValid)
        Assert.Null(semFicheiro.ResultObject)
        Assert.False(gestor.SaveFile(New Byte() {1, 2, 3}, " ").IsValid)

        Assert.Null(gestor.GetFile(""))
        Assert.False(gestor.DeleteFile("", "etag"))
    End Sub

End Class
