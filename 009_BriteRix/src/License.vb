' Holds a school's licence data (version, end date of the current state, state, NIF and school
' name) and turns it into an encrypted string. Encrypt joins the fields into one line separated by
' "|" and hands it to EncryptString. EncryptString encrypts that line with Rijndael, using a key
' and IV derived from a password, and returns Base64 text. DecryptString reverses this with the
' same derivation.
Imports SubSonic
Imports System.Text

Public Class License

    Private Const salt As String = "LICENSE_ENCRYPTION_PASSWORD"

    ''' <summary>
    ''' These numbers are what Encrypt writes, so renumbering them changes the meaning of licences
    ''' already issued.
    ''' </summary>
    Public Enum State As Integer
        Demo = 1
        Unlicensed = 2
        Licensed = 3
        Abandoned = 4
    End Enum

    Private _Version As Integer
    Private _StateEndDate As Date
    Private _LicenseState As State
    Private _NIFEscola As String
    Private _SchoolName As String


    Public ReadOnly Property Version() As Integer
        Get
            Return _Version
        End Get
    End Property

    Public ReadOnly Property StateEndDate() As Date
        Get
            Return _StateEndDate
        End Get
    End Property

    ''' <summary>
    ''' This is the only writable field, so a caller can change the state before calling Encrypt.
    ''' </summary>
    Public Property LicenseState() As State
        Get
            Return _LicenseState
        End Get
        Set(ByVal value As State)
            _LicenseState = value
        End Set
    End Property

    Public ReadOnly Property NIFEscola() As String
        Get
            Return _NIFEscola
        End Get
    End Property

    Public ReadOnly Property SchoolName() As String
        Get
            Return _SchoolName
        End Get
    End Property


    Public Sub New(ByVal versao As Integer, ByVal data As DateTime, ByVal estado As State, ByVal NIF As String, ByVal nome As String)

        _Version = versao
        _StateEndDate = data
        _LicenseState = estado
        _NIFEscola = NIF
        _SchoolName = nome

    End Sub

    Public Function Encrypt() As String
        Dim S As String = "{0}|{1}|{2}|{3}|{4}"

        ' The date is written unpadded, so month 3 and day 5 appear as 3 and 5. NIF and name must
        ' not contain "|", the separator a reader splits on.
        Dim StringSemCriptar As String = String.Format(S, Version, String.Concat(StateEndDate.Year, "-", StateEndDate.Month, "-", StateEndDate.Day), CInt(LicenseState), NIFEscola, SchoolName)

        Return EncryptString(StringSemCriptar, salt)
    End Function

    Public Shared Function EncryptString(ByVal InputText As String, ByVal Password As String) As String
        ' Encriptar String
        Dim Rijn As New Security.Cryptography.RijndaelManaged
        Dim plainText As Byte() = System.Text.Encoding.Unicode.GetBytes(InputText)
        ' The salt is the ASCII text of the password's hash code, computed the same way in
        ' DecryptString so both derive the same key.
        Dim Salt As Byte() = System.Text.Encoding.ASCII.GetBytes(Password.GetHashCode.ToString)
        Dim SecretKey As New Security.Cryptography.Rfc2898DeriveBytes(Password, Salt)

        ' The first 32 derived bytes make the 256-bit key and the next 16 the IV. Each GetBytes
        ' call continues the derived stream, so the order of the two calls matters.
        Using Encryptor As Security.Cryptography.ICryptoTransform = Rijn.CreateEncryptor(SecretKey.GetBytes(32), SecretKey.GetBytes(16))
            Using memoryStream As New IO.MemoryStream
                Using cryptoStream As New Security.Cryptography.CryptoStream(memoryStream, Encryptor, Security.Cryptography.CryptoStreamMode.Write)
                    cryptoStream.Write(plainText, 0, plainText.Length)
                    ' Writes the padded last block so the stream holds the whole ciphertext before
                    ' it is read.
                    cryptoStream.FlushFinalBlock()
                    Dim CipherBytes As Byte() = memoryStream.ToArray()
                    memoryStream.Close()
                    cryptoStream.Close()
                    Dim CipherText As String = Convert.ToBase64String(CipherBytes)
                    Return CipherText
                End Using
            End Using
        End Using
    End Function


    Private Shared Function DecryptString(ByVal InputText As String, ByVal Password As String) As String
        ' Desencriptar
        Dim RijndaelCipher As New Security.Cryptography.RijndaelManaged
        Dim cipherText As Byte() = Convert.FromBase64String(InputText)
        Dim Salt As Byte() = System.Text.Encoding.ASCII.GetBytes(Password.GetHashCode.ToString)
        Dim SecretKey As New Security.Cryptography.Rfc2898DeriveBytes(Password, Salt)

        Using Decryptor As Security.Cryptography.ICryptoTransform = RijndaelCipher.CreateDecryptor(SecretKey.GetBytes(32), SecretKey.GetBytes(16))
            Using memoryStream As New IO.MemoryStream(cipherText)
                Using cryptoStream As New Security.Cryptography.CryptoStream(memoryStream, Decryptor, Security.Cryptography.CryptoStreamMode.Read)
                    ' With padding, the ciphertext is never shorter than the plaintext, so this
                    ' buffer has room for all of it; only the decryptedCount bytes read become
                    ' text.
                    Dim plainText As Byte() = New Byte(cipherText.Length) {}
                    Dim decryptedCount As Integer = cryptoStream.Read(plainText, 0, plainText.Length)
                    memoryStream.Close()
                    cryptoStream.Close()
                    Dim decryptedData As String = System.Text.Encoding.Unicode.GetString(plainText, 0, decryptedCount)
                    Return decryptedData
                End Using
            End Using
        End Using
    End Function

End Class
