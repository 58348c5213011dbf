''' <summary>How a QR code is handed out as an image source (QRCodeService).</summary>
Public Class QRCodeServiceTests

    <Fact>
    Public Sub AQRCodeGivenAsAnImageSourceDeclaresItsPngType()
        Dim png As Byte() = QRCodeService.GetQRCode("https://escola.example/aluno/123")
        Assert.StartsWith("data:image/png;base64,", QRCodeService.GenerateBase64ToImageSrc(QRCodeService.GenerateBase64(png)))
    End Sub

End Class
