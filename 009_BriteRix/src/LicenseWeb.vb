' Carries a web application's licence for one school and converts it to and from an encrypted
' string. Encrypt writes version|year-month-day|state|NIF|name|application and encrypts it through
' EncryptString; the string constructor decrypts through DecryptString and parses the six fields
' back. The cipher and its key and IV derivation match License's. LicenseWebService uses the
' string constructor to learn the version of a licence fetched from the web service.
Imports SubSonic
Imports System.Text

Public Class LicenseWeb

    Private Const salt As String = "LICENSE_ENCRYPTION_PASSWORD"

    ''' <summary>
    ''' Written as the sixth field of the licence, by its number.
    ''' </summary>
    Public Enum Application As Integer
        EnsinoProfissionalWeb = 1
        EnsinoBasicoWeb = 2
    End Enum

    Public Enum State As Integer
        Demo = 1
        Unlicensed = 2
        Licensed = 3
        Abandoned = 4
        ' The names TalroZo's SubSistema reads the same states by: a licence with its data loaded, a trial that
        ' ended or is about to end (both valid up to StateEndDate), an abandoned school.
        DadosCarregados = Licensed
        ''' <summary>
        ''' Aliases share the numbers, so a state read back matches both names; for example, state 1
        ''' equals both Demo and AcabouOuVaiAcabar.
        ''' </summary>
        AcabouOuVaiAcabar = Demo
        Abandonou = Abandoned
    End Enum

    Private mVersion As Integer
    Private mStateEndDate As Date
    Private mLicenseState As State
    Private mNIFEscola As String
    Private mSchoolName As String
    Private mAplicacao As Application


    Public ReadOnly Property Version() As Integer
        Get
            Return mVersion
        End Get
    End Property

    Public ReadOnly Property StateEndDate() As Date
        Get
            Return mStateEndDate
        End Get
    End Property

    Public Property LicenseState() As State
        Get
            Return mLicenseState
        End Get
        Set(ByVal value As State)
            mLicenseState = value
        End Set
    End Property

    Public ReadOnly Property NIFEscola() As String
        Get
            Return mNIFEscola
        End Get
    End Property

    Public ReadOnly Property SchoolName() As String
        Get
            Return mSchoolName
        End Get
    End Property

    Public ReadOnly Property Aplicacao() As Application
        Get
            Return mAplicacao
        End Get
    End Property

    Public Sub New(ByVal versao As Integer, ByVal data As DateTime, ByVal estado As State,
                                                  ByVal NIF As String, ByVal nome As String, ByVal app As LicenseWeb.Application)

        mVersion = versao
        mStateEndDate = data
        mLicenseState = estado
        mNIFEscola = NIF
        mSchoolName = nome
        mAplicacao = app

    End Sub

    ''' <summary>
    ''' Reads a licence as Encrypt writes it. A licence that is empty or cannot be read (not of
    ''' this scheme, or cut short) reads as Unlicensed, version 0.
    ''' </summary>
    Public Sub New(ByVal encrypted As String)
        ' Set first so that the early return for empty input leaves the licence Unlicensed with
        ' version 0.
        mLicenseState = State.Unlicensed
        If String.IsNullOrEmpty(encrypted) Then Return
        Try
            ' Fields come in Encrypt's order: version, date, state, NIF, name, application. A
            ' string from License.Encrypt has only five fields, so reading Tokens(5) throws and
            ' that licence reads as Unlicensed.
            Dim Tokens As String() = DecryptString(encrypted, salt).Split("|"c)
            Dim dataTokens As String() = Tokens(1).Split("-"c)
            Dim versao As Integer = CInt(Tokens(0))
            ' The unpadded year-month-day text splits into three numbers; a month or day out of
            ' range throws.
            Dim data As New Date(CInt(dataTokens(0)), CInt(dataTokens(1)), CInt(dataTokens(2)))
            ' CType does not check the number against the enum, so an unknown state or application
            ' number is kept as read.
            Dim estado As State = CType(CInt(Tokens(2)), State)
            Dim app As Application = CType(CInt(Tokens(5)), Application)
            ' Nothing is assigned until every field has parsed, so a failure leaves NIF, name,
            ' date and application at their defaults.
            mVersion = versao
            mStateEndDate = data
            mLicenseState = estado
            mNIFEscola = Tokens(3)
            mSchoolName = Tokens(4)
            mAplicacao = app
        Catch ex As Exception
            mVersion = 0
            mLicenseState = State.Unlicensed
        End Try
    End Sub

    Public Function Encrypt() As String
        Dim S As String = "{0}|{1}|{2}|{3}|{4}|{5}"

        ' Same layout as License.Encrypt plus the application number as a sixth field, which the
        ' string constructor requires.
        Dim StringSemCriptar As String = String.Format(S, Version, String.Concat(StateEndDate.Year, "-", StateEndDate.Month, "-", StateEndDate.Day), CInt(LicenseState), NIFEscola, SchoolName, CInt(Aplicacao))

        Return EncryptString(StringSemCriptar, salt)
    End Function


    Private Shared Function EncryptString(ByVal InputText As String, ByVal Password As String) As String
        ' Encriptar String
        Dim Rijn As New Security.Cryptography.RijndaelManaged
        Dim plainText As Byte() = System.Text.Encoding.Unicode.GetBytes(InputText)
        ' Salt and key come from the password exactly as in License, so both classes encrypt with
        ' the same key.
        Dim Salt As Byte() = System.Text.Encoding.ASCII.GetBytes(Password.GetHashCode.ToString)
        Dim SecretKey As New Security.Cryptography.Rfc2898DeriveBytes(Password, Salt)

        ' The IV is derived from the password rather than stored with the ciphertext, so
        ' DecryptString rebuilds it the same way.
        Using Encryptor As Security.Cryptography.ICryptoTransform = Rijn.CreateEncryptor(SecretKey.GetBytes(32), SecretKey.GetBytes(16))
            Using memoryStream As New IO.MemoryStream
                Using cryptoStream As New Security.Cryptography.CryptoStream(memoryStream, Encryptor, Security.Cryptography.CryptoStreamMode.Write)
                    cryptoStream.Write(plainText, 0, plainText.Length)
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
        ' Text that is not Base64 throws FormatException here, which the string constructor
        ' catches.
        Dim cipherText As Byte() = Convert.FromBase64String(InputText)
        Dim Salt As Byte() = System.Text.Encoding.ASCII.GetBytes(Password.GetHashCode.ToString)
        Dim SecretKey As New Security.Cryptography.Rfc2898DeriveBytes(Password, Salt)

        Using Decryptor As Security.Cryptography.ICryptoTransform = RijndaelCipher.CreateDecryptor(SecretKey.GetBytes(32), SecretKey.GetBytes(16))
            Using memoryStream As New IO.MemoryStream(cipherText)
                Using cryptoStream As New Security.Cryptography.CryptoStream(memoryStream, Decryptor, Security.Cryptography.CryptoStreamMode.Read)
                    Dim plainText As Byte() = New Byte(cipherText.Length) {}
                    ' A wrong key or damaged data typically fails the padding check here with a
                    ' CryptographicException, which the constructor also catches.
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
