' Describes one submenu entry for a profile: the submenu and parent-menu ids and descriptions, the
' profile key, a code and two access flags. Each property only wraps its private backing field.
' The single constructor takes all eight values. Because it is the only constructor, the language
' provides no parameterless one, so instances always arrive fully populated.
Namespace DALDTOs
Public Class DTOMenu_Perfil
    Private _IdSubMenu As Integer
    Private _DescSubMenu As String
    Private _FkMenuPai As Integer
    Private _DescMenuPai As String
    Private _FkPerfil As Integer
    Private _AcessoTotal As Boolean
    Private _SoLeitura As Boolean
    Private _CodigoMenuSub As String


#Region "GET SET"

    Public Property IdSubMenu() As Integer
        Get
            Return _IdSubMenu
        End Get
        Set(value As Integer)
            _IdSubMenu = value
        End Set
    End Property

    Public Property DescSubMenu() As String
        Get
            Return _DescSubMenu
        End Get
        Set(value As String)
            _DescSubMenu = value
        End Set
    End Property

    Public Property FkMenuPai() As Integer
        Get
            Return _FkMenuPai
        End Get
        Set(value As Integer)
            _FkMenuPai = value
        End Set
    End Property

    Public Property DescMenuPai() As String
        Get
            Return _DescMenuPai
        End Get
        Set(value As String)
            _DescMenuPai = value
        End Set
    End Property

    Public Property FkPerfil() As Integer
        Get
            Return _FkPerfil
        End Get
        Set(value As Integer)
            _FkPerfil = value
        End Set
    End Property

    Public Property AcessoTotal() As Boolean
        Get
            Return _AcessoTotal
        End Get
        Set(value As Boolean)
            _AcessoTotal = value
        End Set
    End Property

    Public Property SoLeitura() As Boolean
        Get
            Return _SoLeitura
        End Get
        Set(value As Boolean)
            _SoLeitura = value
        End Set
    End Property

    Public Property CodigoMenuSub() As String
        Get
            Return _CodigoMenuSub
        End Get
        Set(value As String)
            _CodigoMenuSub = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' True when either flag is set. For example, AcessoTotal False with SoLeitura True gives True;
    ''' only when both are False does the result become False.
    ''' </summary>
    Function VisibilidadeSubControlo() As Boolean
        Return _AcessoTotal OrElse _SoLeitura
    End Function

    ''' <summary>
    ''' The parameters share the property names apart from case, and VB is case-insensitive, so
    ''' writing IdSubMenu = idsubmenu here would bind to the parameter. The body therefore assigns
    ''' the underscore fields directly. Note that codigosubmenu feeds _CodigoMenuSub.
    ''' </summary>
    Sub New(idsubmenu As Integer, descsubmenu As String, fkmenupai As Integer, _
            descmenupai As String, fkperfil As Integer, acessototal As Boolean, soleitura As Boolean, _
            codigosubmenu As String)

        _IdSubMenu = idsubmenu
        _DescSubMenu = descsubmenu
        _FkMenuPai = fkmenupai
        _DescMenuPai = descmenupai
        _FkPerfil = fkperfil
        _AcessoTotal = acessototal
        _SoLeitura = soleitura
        _CodigoMenuSub = codigosubmenu
    End Sub

End Class
End Namespace
