' Holds one submenu's access rules for one profile: the submenu's and parent menu's ids and
' labels, the profile name, separate create, edit and delete flags, a read-only flag and a submenu
' code. Three read-only properties derive decisions from those flags. Visivel says whether the
' submenu shows, AcessoTotal whether every action is allowed, and Gravar whether saving is
' allowed. They read the current fields each time, so changing a flag through its setter changes
' the answers at once.
Namespace DALDTOsSASE
Public Class configuracaodeAcesso
    Private _IdSubMenu As Integer
    Private _DescSubMenu As String
    Private _FkMenuPai As Integer
    Private _DescMenuPai As String
    Private _NomePerfil As String
    ''' <summary>
    ''' The three action flags feed all three derived properties. SoLeitura feeds only Visivel.
    ''' </summary>
    Private _PCriar As Boolean
    Private _PEditar As Boolean
    Private _PApagar As Boolean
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
    Public Property NomePerfil() As String
        Get
            Return _NomePerfil
        End Get
        Set(ByVal value As String)
            _NomePerfil = value
        End Set
    End Property
    Public Property PCriar() As Boolean
        Get
            Return _PCriar
        End Get
        Set(ByVal value As Boolean)
            _PCriar = value
        End Set
    End Property
    Public Property PEditar() As Boolean
        Get
            Return _PEditar
        End Get
        Set(ByVal value As Boolean)
            _PEditar = value
        End Set
    End Property
    Public Property PApagar() As Boolean
        Get
            Return _PApagar
        End Get
        Set(ByVal value As Boolean)
            _PApagar = value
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
    'Esta propriedade serve para indicar se o Submenu se encontra visivel ou não,
    Public ReadOnly Property Visivel() As Boolean
        Get
            ' Works out to PCriar Or PEditar Or PApagar Or SoLeitura. With all four False the
            ' result is False. Any one action flag alone, such as PApagar True, gives True, and
            ' SoLeitura alone also gives True.
            If _PCriar = False AndAlso _PApagar = False AndAlso _PEditar = False Then
                If _SoLeitura Then
                    Return True
                End If
                Return False
            End If
            Return True
        End Get
    End Property
    'Esta propriedade serve para indicar se PODE APAGAR, EDITAR E GRAVAR NO VIEWCONTROL associado
    'se for falso então não pode editar apagar e criar/editar
    Public ReadOnly Property AcessoTotal() As Boolean
        Get
            ' Needs all three action flags. With PCriar and PEditar True and PApagar False this is
            ' False, while Gravar is still True. SoLeitura has no effect here.
            Return _PApagar AndAlso _PEditar AndAlso _PCriar
        End Get
    End Property
    'Esta propriedade serve apenas para validar se o controlador com o qual estamos a lidar pode GRAVAR ou EDITAR ALGO 
    Public ReadOnly Property Gravar() As Boolean
        Get
            ' Delete permission is ignored: PApagar True with the other two False gives False.
            Return _PEditar OrElse _PCriar
        End Get
    End Property
    ''' <summary>
    ''' Four Boolean arguments follow one another in the order create, edit, delete, read-only.
    ''' Passing them in another order compiles and changes every derived answer.
    ''' </summary>
    Public Sub New(ByVal idsubmenu As Integer, ByVal descsubmenu As String, ByVal fkmenupai As Integer, ByVal descmenupai As String, ByVal nomeperfil As String, ByVal pcriar As Boolean, ByVal peditar As Boolean, ByVal papagar As Boolean _
                   , ByVal soleitura As Boolean, ByVal codigosubmenu As String)
        _IdSubMenu = idsubmenu
        _DescSubMenu = descsubmenu
        _FkMenuPai = fkmenupai
        _DescMenuPai = descmenupai
        _NomePerfil = nomeperfil
        _PCriar = pcriar
        _PEditar = peditar
        _PApagar = papagar
        _SoLeitura = soleitura
        _CodigoMenuSub = codigosubmenu
    End Sub
End Class
End Namespace
