' Holds SMTP mail settings (server, login, password, port and an SSL flag) exactly as given to the
' constructor. No value is parsed or checked here.
Namespace DALDTOs
Public Class DTOConfiguracao
    Private _Email_SMTP As String
    Public Property Email_SMTP() As String
        Get
            Return _Email_SMTP
        End Get
        Set(ByVal value As String)
            _Email_SMTP = value
        End Set
    End Property

    Private _Email_LoginSMTP As String
    Public Property Email_LoginSMTP() As String
        Get
            Return _Email_LoginSMTP
        End Get
        Set(value As String)
            _Email_LoginSMTP = value
        End Set
    End Property

    Private _Email_PassSMTP As String
    Public Property Email_PassSMTP() As String
        Get
            Return _Email_PassSMTP
        End Get
        Set(value As String)
            _Email_PassSMTP = value
        End Set
    End Property

    ''' <summary>
    ''' The port is held as text, so no numeric conversion or range check happens here; a value such
    ''' as "25" stays a string.
    ''' </summary>
    Private _Email_PortaSMTP As String
    Public Property Email_PortaSMTP() As String
        Get
            Return _Email_PortaSMTP
        End Get
        Set(ByVal value As String)
            _Email_PortaSMTP = value
        End Set
    End Property

    ''' <summary>
    ''' Email_SSL is False only until the constructor runs, which always sets it from its argument.
    ''' </summary>
    Private _Email_SSL As Boolean
    Public Property Email_SSL() As Boolean
        Get
            Return _Email_SSL
        End Get
        Set(value As Boolean)
            _Email_SSL = value
        End Set
    End Property


    Public Sub New(ByVal EmailSMTP As String, ByVal EmailLoginSMTP As String, ByVal EmailPassSMTP As String, ByVal EmailPortaSMTP As String, ByVal EmailSSL As Boolean)
        ' Fields are assigned directly, bypassing the setters, in the same order as the
        ' parameters.
        _Email_SMTP = EmailSMTP
        _Email_LoginSMTP = EmailLoginSMTP
        _Email_PassSMTP = EmailPassSMTP
        _Email_PortaSMTP = EmailPortaSMTP
        _Email_SSL = EmailSSL
    End Sub
End Class
End Namespace
