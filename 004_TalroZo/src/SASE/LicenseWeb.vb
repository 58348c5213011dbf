Imports MilaLia.Core
Namespace SASE
    Public Class LicenseWeb
        Private Const salt As String = "LICENSE_ENCRYPTION_PASSWORD"

#Region "Enums"
        Public Enum Application
            InovarSASE = 7
        End Enum

        Public Enum State
            Demo = 1
            Unlicensed = 2
            Licensed = 3
            Abandoned = 4
        End Enum

#End Region

#Region "Properties"
        Private _Version As Integer
        Public ReadOnly Property Version As Integer
            Get
                Return Me._Version
            End Get
        End Property
        Private _StateEndDate As Date
        Public ReadOnly Property StateEndDate As Date
            Get
                Return Me._StateEndDate
            End Get
        End Property
        Private _LicenseState As LicenseWeb.State
        Public Property LicenseState As LicenseWeb.State
            Get
                Return Me._LicenseState
            End Get
            Set(value As LicenseWeb.State)
                Me._LicenseState = value
            End Set
        End Property
        Private _NIFEscola As String
        Public ReadOnly Property NIFEscola As String
            Get
                Return Me._NIFEscola
            End Get
        End Property
        Private _SchoolName As String
        Public ReadOnly Property SchoolName As String
            Get
                Return Me._SchoolName
            End Get
        End Property
        Private _Aplicacao As LicenseWeb.Application
        Public ReadOnly Property Aplicacao As LicenseWeb.Application
            Get
                Return Me._Aplicacao
            End Get
        End Property
#End Region
        Public Sub New(versao As Integer, data As Date, estado As LicenseWeb.State, NIF As String, nome As String, app As LicenseWeb.Application)
            Me._Version = versao
            Me._StateEndDate = data
            Me._LicenseState = estado
            Me._NIFEscola = NIF
            Me._SchoolName = nome
            Me._Aplicacao = app
        End Sub
        Public Sub New(encrypted As String)
            If encrypted Is Nothing Then Return
            If encrypted = "" Then Return

            Dim decrypted As String = DecryptString(encrypted, salt)
            Dim Tokens As String() = decrypted.Split("|")
            Me._Version = Tokens(0)

            Dim dataTokens As String() = Tokens(1).Split("-")
            Me._StateEndDate = New Date(dataTokens(0), dataTokens(1), dataTokens(2))
            Me._LicenseState = Tokens(2)
            Me._NIFEscola = Tokens(3)
            Me._SchoolName = Tokens(4)
            Me._Aplicacao = Tokens(5)
        End Sub

        Public Function Encrypt() As String
            Dim toEncrypt As String = String.Format("{0}|{1}|{2}|{3}|{4}|{5}", Me.Version, Me.StateEndDate.Year & "-" & Me.StateEndDate.Month & "-" & Me.StateEndDate.Day, CInt(Me.LicenseState), Me.NIFEscola, Me.SchoolName, CInt(Me.Aplicacao))

            Return EncryptString(toEncrypt, salt)
        End Function

        Private Shared Function EncryptString(InputText As String, Password As String) As String
            ' Get the bytes of the string
            Dim RijndaelCipher As New System.Security.Cryptography.RijndaelManaged
            Dim PlainText() As Byte = System.Text.Encoding.Unicode.GetBytes(InputText)
            Dim SaltBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(Password.GetHashCode.ToString)
            Dim SecretKey As New System.Security.Cryptography.Rfc2898DeriveBytes(Password, SaltBytes)

            ' Create a encryptor from the existing SecretKey bytes.
            ' We use 32 bytes for the secret key
            ' (the default Rijndael key length is 256 bit = 32 bytes) and
            ' then 16 bytes for the IV (initialization vector),
            ' (the default Rijndael IV length is 128 bit = 16 bytes)
            Using Encryptor As System.Security.Cryptography.ICryptoTransform = RijndaelCipher.CreateEncryptor(SecretKey.GetBytes(32), SecretKey.GetBytes(16))
                ' Create a MemoryStream that is going to hold the encrypted bytes 
                Using memoryStream As New System.IO.MemoryStream
                    ' Create a CryptoStream through which we are going to be processing our data. 
                    ' CryptoStreamMode.Write means that we are going to be writing data 
                    ' to the stream and the output will be written in the MemoryStream
                    ' we have provided. (always use write mode for encryption) 
                    Using cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, Encryptor, System.Security.Cryptography.CryptoStreamMode.Write)
                        ' Start the encryption process. 
                        cryptoStream.Write(PlainText, 0, PlainText.Length)
                        ' Finish encrypting. 
                        cryptoStream.FlushFinalBlock()

                        ' Convert our encrypted data from a memory stream into a byte array. 
                        Dim CipherBytes As Byte() = memoryStream.ToArray
                        ' Close both streams. 
                        memoryStream.Close()
                        cryptoStream.Close()
                        ' Convert encrypted data into a base64-encoded string. 
                        Dim EncryptedData As String = Convert.ToBase64String(CipherBytes)
                        ' Return encrypted string. 
                        Return EncryptedData
                    End Using
                End Using
            End Using
        End Function

        Private Shared Function DecryptString(InputText As String, Password As String) As String
            Dim RijndaelCipher As New System.Security.Cryptography.RijndaelManaged
            Dim EncryptedData() As Byte = Convert.FromBase64String(InputText)
            Dim SaltBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(Password.GetHashCode.ToString)
            Dim SecretKey As New System.Security.Cryptography.Rfc2898DeriveBytes(Password, SaltBytes)

            ' Create a decryptor from the existing SecretKey bytes. 
            Using decryptor As System.Security.Cryptography.ICryptoTransform = RijndaelCipher.CreateDecryptor(SecretKey.GetBytes(32), SecretKey.GetBytes(16))
                Using memoryStream As New System.IO.MemoryStream(EncryptedData)
                    ' Create a CryptoStream. (always use Read mode for decryption). 
                    Using cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Read)
                        ' Since at this point we don't know what the size of decrypted data
                        ' will be, allocate the buffer long enough to hold EncryptedData;
                        ' DecryptedData is never longer than EncryptedData.
                        Dim PlainText(EncryptedData.Length) As Byte
                        ' Start decrypting. 
                        Dim DecryptedCount As Integer = cryptoStream.Read(PlainText, 0, PlainText.Length)

                        ' Close both streams. 
                        memoryStream.Close()
                        cryptoStream.Close()
                        ' Convert decrypted data into a string.  
                        ' Let us assume that the original data is a string, Return the Decrypted string. 
                        Dim DecryptedData As String = System.Text.Encoding.Unicode.GetString(PlainText, 0, DecryptedCount)

                        Return DecryptedData
                    End Using
                End Using
            End Using
        End Function
    End Class

End Namespace
