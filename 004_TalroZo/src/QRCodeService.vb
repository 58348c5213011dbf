' Renders text as a QR code image and returns PNG or JPEG bytes, with helpers that turn bytes into
' a base64 data URI for an image source. The style and overload entry points set colours, icon,
' encoding, module size and error-correction level. All of them end in the overload whose level is
' the fifth argument, which builds the QRCoder data, draws the bitmap and encodes it into a memory
' stream. Icon bytes are first decoded into a separate bitmap that is disposed once the image is
' drawn.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports QRCoder

Public Class QRCodeService

    Public Overloads Shared Function GetQRCode(qrCodeDatastr As String, icon As Byte()) As Byte()
        ' The icon may be Nothing when the bytes are empty or not an image, and the code is then
        ' drawn without a logo.
        Using iconT = tryGetBitmap(icon)
            Return GetQRCode_GalmelioStyle(qrCodeDatastr, iconT)
        End Using
    End Function

    Public Overloads Shared Function GetQRCode(qrCodeDatastr As String) As Byte()
        ' No icon is overlaid in this case.
        Dim icon As Bitmap = Nothing
        Return GetQRCode_GalmelioStyle(qrCodeDatastr, icon)
    End Function

    Public Shared Function GetQRCode_GalmelioStyle(qrCodeDatastr As String, icon As Bitmap) As Byte()
        ' The preset draws dark modules in #047792 on white as PNG at 20 pixels per module with
        ' level M.
        Return GetQRCode(qrCodeDatastr,
                         ColorTranslator.FromHtml("#047792"),
                         Color.White,
                         icon,
                         False,
                         20,
                         QRCodeGenerator.ECCLevel.M)
    End Function

    Public Shared Function GetQRCodeNormalStyle(qrCodeDatastr As String, Optional jpgEncoder As Boolean = False, Optional pixelsPerModule As Integer = 20, Optional level As QRCodeGenerator.ECCLevel = QRCodeGenerator.ECCLevel.M) As Byte()
        Return GetQRCode(qrCodeDatastr,
                         Color.Black,
                             Color.White,
                             Nothing,
                             jpgEncoder,
                             pixelsPerModule, level)
    End Function


    Public Shared Function GetQRCodeConsulta(qrCodeDatastr As String) As Byte()
        ' Level Q restores more damaged modules than the M used by the other presets, at the cost
        ' of a denser code.
        Return GetQRCode(qrCodeDatastr,
                         Color.Black,
                             Color.White,
                             Nothing,
                             QRCodeGenerator.ECCLevel.Q,
                             False,
                             pixelsPerModule:=20)
    End Function

    Public Overloads Shared Function GetQRCode(qrCodeDatastr As String, darkColor As System.Drawing.Color, lightColor As System.Drawing.Color, icon As Bitmap, Optional jpgEncoder As Boolean = False, Optional pixelsPerModule As Integer = 20, Optional level As QRCodeGenerator.ECCLevel = QRCodeGenerator.ECCLevel.M) As Byte()
        ' Only the parameter order changes here, so a call that passes a level positionally in
        ' fifth place binds to the next overload.
        Return GetQRCode(qrCodeDatastr, darkColor, lightColor, icon, level, jpgEncoder, pixelsPerModule)
    End Function

    Public Overloads Shared Function GetQRCode(qrCodeDatastr As String, darkColor As System.Drawing.Color, lightColor As System.Drawing.Color, icon As Bitmap, level As QRCodeGenerator.ECCLevel, Optional jpgEncoder As Boolean = False, Optional pixelsPerModule As Integer = 20) As Byte()
        Dim qrCodeBytes As Byte() = Nothing

        ' Null or empty text yields Nothing rather than an image.
        If String.IsNullOrEmpty(qrCodeDatastr) Then Return qrCodeBytes

        Using qrGenerator As New QRCodeGenerator()
            ' The two False flags leave out forced UTF-8 and a UTF-8 BOM, so QRCoder chooses the
            ' text encoding.
            Using qrCodeData As QRCodeData = qrGenerator.CreateQrCode(qrCodeDatastr, level, False, False)
                Using qrCode As QRCode = New QRCode(qrCodeData)
                    ' pixelsPerModule fixes the size: a version 1 code has 21 modules plus a
                    ' 4-module quiet zone on each side, so 29 × 20 gives 580 × 580 pixels.
                    Using qrCodeImage As Bitmap = qrCode.GetGraphic(pixelsPerModule, darkColor, lightColor, icon) 'change black with the desire color
                        Using ms As New MemoryStream()
                            If jpgEncoder Then
                                Dim myImageCodecInfo As ImageCodecInfo
                                Dim myEncoder As System.Drawing.Imaging.Encoder
                                Dim myEncoderParameter As EncoderParameter
                                Dim myEncoderParameters As EncoderParameters
                                ' Get an ImageCodecInfo object that represents the JPEG codec.
                                Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
                                ' The JPEG codec is found by matching its format GUID.
                                myImageCodecInfo = codecs.FirstOrDefault(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)

                                ' Create an Encoder object based on the GUID 
                                ' for the Quality parameter category.
                                myEncoder = System.Drawing.Imaging.Encoder.Quality

                                ' Create an EncoderParameters object. 
                                ' An EncoderParameters object has an array of EncoderParameter 
                                ' objects. In this case, there is only one 
                                ' EncoderParameter object in the array.
                                myEncoderParameters = New EncoderParameters(1)

                                ' Save the bitmap as JPEG with quality level 50.
                                myEncoderParameter = New EncoderParameter(myEncoder, 50L)
                                myEncoderParameters.Param(0) = myEncoderParameter
                                qrCodeImage.Save(ms, myImageCodecInfo, myEncoderParameters)

                            Else
                                qrCodeImage.Save(ms, ImageFormat.Png)
                            End If
                            ' ToArray copies the whole buffer whatever the stream position, and
                            ' must run before the stream is disposed.
                            qrCodeBytes = ms.ToArray()
                        End Using
                    End Using
                End Using
            End Using
        End Using

        Return qrCodeBytes
    End Function

    Public Shared Function GenerateBase64(data As Byte()) As String
        Return Convert.ToBase64String(data)
    End Function

    Public Shared Function GenerateBase64ToImageSrc(base64 As String) As String
        ' Gif is the fallback when the prefix is unknown or the input is Nothing.
        Dim mediaType As String = "gif"
        If base64 IsNot Nothing Then
            ' These prefixes are the base64 forms of the PNG file signature and the JPEG start
            ' marker.
            If base64.StartsWith("iVBORw0KGgo", StringComparison.Ordinal) Then mediaType = "png"
            If base64.StartsWith("/9j/", StringComparison.Ordinal) Then mediaType = "jpeg"
        End If
        ' A Nothing value formats as an empty payload after the comma.
        Return String.Format("data:image/{0};base64,{1}", mediaType, base64)
    End Function

    Private Shared Function tryGetBitmap(bytes As Byte()) As Bitmap
        ' Missing bytes give Nothing, so the caller draws with no icon.
        If (bytes Is Nothing OrElse bytes.Length = 0) Then Return Nothing

        Try
            Using ms As New MemoryStream(bytes)
                Using src As New Bitmap(ms)
                    ' GDI+ needs a stream-backed Bitmap's stream to stay open, so a copy is
                    ' returned before the stream closes.
                    Return New Bitmap(src)
                End Using
            End Using
        Catch ex As Exception
            ' Any decode failure is swallowed and treated as no icon.
            Return Nothing
        End Try

    End Function
End Class
