' Holds one submenu entry as seen by a given profile: the submenu's id and label, its parent
' menu's id and label, the profile key, two access flags and a submenu code.
' VisibilidadeSubControlo turns the two flags into a single show-or-hide answer, and the
' constructor fills every field.
Namespace DALDTOsSASE
Public Class DTOMenu_Perfil
    Private _IdSubMenu As Integer
    Private _DescSubMenu As String
    Private _FkMenuPai As Integer
    Private _DescMenuPai As String
    Private _FkPerfil As Integer
    ''' <summary>
    ''' Stored flag here, unlike configuracaodeAcesso, where the property of the same name is worked
    ''' out from three permission flags.
    ''' </summary>
    Private _AcessoTotal As Boolean
    Private _SoLeitura As Boolean
    Private _CodigoMenuSub As String


    Public Property IdSubMenu() As Integer
        Get
            Return _IdSubMenu
        End Get
        Set(ByVal value As Integer)
            _IdSubMenu = value
        End Set
    End Property
    Public Property DescSubMenu() As String
        Get
            Return _DescSubMenu
        End Get
        Set(ByVal value As String)
            _DescSubMenu = value
        End Set
    End Property
    Public Property FkMenuPai() As Integer
        Get
            Return _FkMenuPai
        End Get
        Set(ByVal value As Integer)
            _FkMenuPai = value
        End Set
    End Property
    Public Property DescMenuPai() As String
        Get
            Return _DescMenuPai
        End Get
        Set(ByVal value As String)
            _DescMenuPai = value
        End Set
    End Property
    Public Property FkPerfil() As Integer
        Get
            Return _FkPerfil
        End Get
        Set(ByVal value As Integer)
            _FkPerfil = value
        End Set
    End Property
    Public Property AcessoTotal() As Boolean
        Get
            Return _AcessoTotal
        End Get
        Set(ByVal value As Boolean)
            _AcessoTotal = value
        End Set
    End Property
    Public Property SoLeitura() As Boolean
        Get
            Return _SoLeitura
        End Get
        Set(ByVal value As Boolean)
            _SoLeitura = value
        End Set
    End Property

    Public Property CodigoMenuSub() As String
        Get
            Return _CodigoMenuSub
        End Get
        Set(ByVal value As String)
            _CodigoMenuSub = value
        End Set
    End Property
    ''' <summary>
    ''' True when either flag is set. AcessoTotal False with SoLeitura True gives True, both True
    ''' gives True, and only both False hides the submenu.
    ''' </summary>
    Public Function VisibilidadeSubControlo() As Boolean
        Return _AcessoTotal OrElse _SoLeitura
    End Function
    ''' <summary>
    ''' The last argument, codigosubmenu, fills the field exposed as CodigoMenuSub. The two Boolean
    ''' arguments sit side by side, so swapping them compiles without error.
    ''' </summary>
    Public Sub New(ByVal idsubmenu As Integer, ByVal descsubmenu As String, ByVal fkmenupai As Integer, ByVal descmenupai As String, ByVal fkperfil As Integer, ByVal acessototal As Boolean, ByVal soleitura As Boolean, ByVal codigosubmenu As String)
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
