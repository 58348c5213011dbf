' Carries one person's record between data access and callers: process number, name, tax number,
' email, phone, mobile, identification number, login and password. Each property is a plain
' read/write wrapper over its private field, with no validation or conversion. The nine-argument
' constructor fills all fields in one positional call. The parameterless one leaves them at
' defaults for assignment through the properties.
Namespace DALDTOs
Public Class DTOPessoalGestREC
    Dim _Numproc As Integer
    Dim _Nome As String
    ''' <summary>
    ''' Receives the constructor's NIF argument and is held as a Double.
    ''' </summary>
    Dim _Cf As Double
    Dim _Email As String
    Dim _Telef As String
    Dim _Telemovel As String
    ''' <summary>
    ''' Receives the constructor's NumBI argument; as an Integer it keeps no leading zeros from the
    ''' source value.
    ''' </summary>
    Dim _NumeroIdentificacao_Me As Integer
    Dim _Login As String
    ''' <summary>
    ''' Stores exactly the string it is given; the class neither transforms nor checks it.
    ''' </summary>
    Dim _Passw As String

    Public Property Numproc() As Integer
        Get
            Return _Numproc
        End Get
        Set(ByVal value As Integer)
            _Numproc = value
        End Set
    End Property

    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property

    Public Property Cf() As Double
        Get
            Return _Cf
        End Get
        Set(ByVal value As Double)
            _Cf = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Public Property Telef() As String
        Get
            Return _Telef
        End Get
        Set(ByVal value As String)
            _Telef = value
        End Set
    End Property

    Public Property Telemovel() As String
        Get
            Return _Telemovel
        End Get
        Set(ByVal value As String)
            _Telemovel = value
        End Set
    End Property

    Public Property NumeroIdentificacao_Me() As Integer
        Get
            Return _NumeroIdentificacao_Me
        End Get
        Set(ByVal value As Integer)
            _NumeroIdentificacao_Me = value
        End Set
    End Property

    Public Property Login() As String
        Get
            Return _Login
        End Get
        Set(ByVal value As String)
            _Login = value
        End Set
    End Property

    Public Property Passw() As String
        Get
            Return _Passw
        End Get
        Set(ByVal value As String)
            _Passw = value
        End Set
    End Property

    ''' <summary>
    ''' Arguments are positional and several share a type, so swapping two of them, such as the
    ''' phone and mobile strings, compiles and silently stores them in the wrong fields.
    ''' </summary>
    Public Sub New(ByVal Processo As Integer, ByVal NomeFuncionario As String, ByVal NIF As Double, ByVal EmailFuncionario As String, ByVal TelefoneFuncionario As String, ByVal TelemovelFuncionario As String, ByVal NumBI As Integer, ByVal LoginUtil As String, ByVal Password As String)

        _Numproc = Processo
        _Nome = NomeFuncionario
        _Cf = NIF
        _Email = EmailFuncionario
        _Telef = TelefoneFuncionario
        _Telemovel = TelemovelFuncionario
        _NumeroIdentificacao_Me = NumBI
        _Login = LoginUtil
        _Passw = Password
    End Sub

    ''' <summary>
    ''' Leaves integers at 0, Cf at 0.0 and all strings at Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
End Namespace
