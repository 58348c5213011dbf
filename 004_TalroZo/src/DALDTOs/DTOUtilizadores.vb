' Holds one user record, with its key, process number, name, login, password, email and profiles.
' Every value arrives together through the single constructor. The properties are plain read/write
' wrappers over private fields, with no checks or conversions.
Namespace DALDTOs
Public Class DTOUtilizadores

    Private _PK_Utilizador As Integer
    Public Property PK_Utilizador() As Integer
        Get
            Return _PK_Utilizador
        End Get
        Set(ByVal Value As Integer)
            _PK_Utilizador = Value
        End Set
    End Property

    Private _Processo As Integer
    Public Property Processo() As Integer
        Get
            Return _Processo
        End Get
        Set(ByVal Value As Integer)
            _Processo = Value
        End Set
    End Property

    Private _Utilizador As String
    Public Property Utilizador() As String
        Get
            Return _Utilizador
        End Get
        Set(ByVal Value As String)
            _Utilizador = Value
        End Set
    End Property

    Private _Login As String
    Public Property Login() As String
        Get
            Return _Login
        End Get
        Set(ByVal Value As String)
            _Login = Value
        End Set
    End Property

    Private _Password As String
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property
    Private _Email As String
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal Value As String)
            _Email = Value
        End Set
    End Property

    Private _Perfis As String
    ''' <summary>
    ''' The profiles are kept as one string. This class does not split or parse it.
    ''' </summary>
    Public Property Perfis() As String
        Get
            Return _Perfis
        End Get
        Set(ByVal Value As String)
            _Perfis = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor writes the backing fields directly. Since every setter only assigns, this
    ''' has the same effect as going through the properties. There is no parameterless constructor,
    ''' so every instance needs all seven values.
    ''' </summary>
    Public Sub New(PKUtilizador As Integer, NumProcesso As Integer, NomeUtilizador As String, LoginUtilizador As String, PasswordUtilizador As String, EmailUtilizador As String, PerfisUtilizador As String)

        _PK_Utilizador = PKUtilizador
        _Processo = NumProcesso
        _Utilizador = NomeUtilizador
        _Login = LoginUtilizador
        _Password = PasswordUtilizador
        _Email = EmailUtilizador
        _Perfis = PerfisUtilizador

    End Sub

End Class
End Namespace
