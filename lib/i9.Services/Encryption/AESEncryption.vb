Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Encryption

    ''' <summary>
    ''' AES over text: the key bytes are the SHA-256 hash of the key text, cut to the key size; each
    ''' Encrypt draws a new IV and returns Base64 of IV followed by the cipher text (no IV in ECB mode).
    ''' </summary>
    Public Class AESEncryption

        ''' <summary>
        ''' The first keySize\8 bytes of the hash: 256 gives all 32 bytes, 128 the first 16; any
        ''' size above 256 still gives only 32.
        ''' </summary>
        Private ReadOnly _key As Byte()
        Private ReadOnly _mode As CipherMode
        Private ReadOnly _blockSize As Integer
        Private ReadOnly _padding As PaddingMode

        Public Sub New(key As String)
            Me.New(key, CipherMode.CBC, 256, 128, PaddingMode.PKCS7)
        End Sub

        Public Sub New(key As String, mode As CipherMode, keySize As Integer, blockSize As Integer, padding As PaddingMode)
            ' Nothing and the empty string are both refused here, before any hashing.
            If String.IsNullOrEmpty(key) Then Throw New ArgumentException("No encryption key.", NameOf(key))
            Using sha = SHA256.Create()
                _key = sha.ComputeHash(Encoding.UTF8.GetBytes(key)).Take(keySize \ 8).ToArray()
            End Using
            _mode = mode
            _blockSize = blockSize
            _padding = padding
        End Sub

        Private Function Create() As Aes
            Dim aes = System.Security.Cryptography.Aes.Create()
            aes.BlockSize = _blockSize
            ' KeySize follows the bytes actually kept, so a keySize above 256 yields a 256-bit key
            ' rather than a mismatch.
            aes.KeySize = _key.Length * 8
            aes.Key = _key
            aes.Mode = _mode
            aes.Padding = _padding
            Return aes
        End Function

        Public Function Encrypt(plainText As String) As String
            Using aes = Create()
                ' IV length in bytes is block size over 8, e.g. 128 gives 16; ECB uses no IV, so
                ' nothing is prepended.
                Dim ivLength = If(_mode = CipherMode.ECB, 0, _blockSize \ 8)
                ' A fresh random IV each call makes the same text encrypt to different output.
                If ivLength > 0 Then aes.GenerateIV()
                ' Nothing is encrypted as the empty string.
                Dim data = Encoding.UTF8.GetBytes(If(plainText, ""))
                Using enc = aes.CreateEncryptor(), ms As New MemoryStream()
                    ' The IV goes first so Decrypt can take it back from the front of the bytes.
                    ms.Write(aes.IV, 0, ivLength)
                    ' Closing the CryptoStream writes the final padded block; ms.ToArray is read
                    ' only after that.
                    Using cs As New CryptoStream(ms, enc, CryptoStreamMode.Write)
                        cs.Write(data, 0, data.Length)
                    End Using
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Function

        Public Function Decrypt(cipherText As String) As String
            ' Text that is not valid Base64 throws here.
            Dim all = Convert.FromBase64String(cipherText)
            Using aes = Create()
                Dim ivLength = If(_mode = CipherMode.ECB, 0, _blockSize \ 8)
                ' The first ivLength bytes are the IV; the cipher text is read from the rest.
                If ivLength > 0 Then aes.IV = all.Take(ivLength).ToArray()
                Using dec = aes.CreateDecryptor(),
                      ms As New MemoryStream(all, ivLength, all.Length - ivLength),
                      cs As New CryptoStream(ms, dec, CryptoStreamMode.Read),
                      reader As New StreamReader(cs, Encoding.UTF8)
                    ' Decoded as UTF-8, matching how Encrypt encoded the text.
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Function

    End Class

End Namespace
