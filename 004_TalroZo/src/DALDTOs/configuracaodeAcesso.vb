' Describes one profile's rights on one submenu: the submenu's id, description and CodigoMenuSub,
' the parent menu's FkMenuPai and description, the NomePerfil, and four Boolean rights flags. Two
' read-only properties recompute summary answers from those flags on every read, so changing a
' flag through its setter changes Visivel and AcessoTotal at once. The ten-argument constructor is
' the only one, so every instance starts with all values set.
Namespace DALDTOs

    Public Class configuracaodeAcesso
        Private _IdSubMenu As Integer
        Private _DescSubMenu As String
        Private _FkMenuPai As Integer
        Private _DescMenuPai As String
        Private _NomePerfil As String
        Private _PCriar As Boolean
        Private _PEditar As Boolean
        Private _PApagar As Boolean
        Private _SoLeitura As Boolean
        ''' <summary>
        ''' Filled from the last constructor argument, codigosubmenu, whose words come in a
        ''' different order from this field's name.
        ''' </summary>
        Private _CodigoMenuSub As String


        Public Property IdSubMenu() As Integer
            Get
                Return Me._IdSubMenu
            End Get
            Set(ByVal value As Integer)
                Me._IdSubMenu = value
            End Set
        End Property

        Public Property DescSubMenu() As String
            Get
                Return Me._DescSubMenu
            End Get
            Set(ByVal value As String)
                Me._DescSubMenu = value

            End Set
        End Property

        Public Property FkMenuPai() As Integer
            Get
                Return Me._FkMenuPai
            End Get
            Set(ByVal value As Integer)
                Me._FkMenuPai = value

            End Set
        End Property


        Public Property DescMenuPai() As String
            Get
                Return Me._DescMenuPai
            End Get
            Set(ByVal value As String)
                Me._DescMenuPai = value

            End Set
        End Property

        Public Property NomePerfil() As String
            Get
                Return Me._NomePerfil
            End Get
            Set(ByVal value As String)
                Me._NomePerfil = value

            End Set
        End Property

        Public Property PCriar() As Boolean
            Get
                Return Me._PCriar
            End Get
            Set(ByVal value As Boolean)
                Me._PCriar = value

            End Set
        End Property


        Public Property PEditar() As Boolean
            Get
                Return Me._PEditar
            End Get
            Set(ByVal value As Boolean)
                Me._PEditar = value

            End Set
        End Property

        Public Property PApagar() As Boolean
            Get
                Return Me._PApagar
            End Get
            Set(ByVal value As Boolean)
                Me._PApagar = value

            End Set
        End Property

        Public Property SoLeitura() As Boolean
            Get
                Return Me._SoLeitura
            End Get
            Set(ByVal value As Boolean)
                Me._SoLeitura = value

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
        ''' True when at least one of the four flags is set. With only SoLeitura True the result is
        ''' True, and with all four False it is False.
        ''' </summary>
        Public ReadOnly Property Visivel() As Boolean
            Get
                Return _PCriar OrElse _PApagar OrElse _PEditar OrElse _SoLeitura
            End Get
        End Property

        ''' <summary>
        ''' Needs PCriar, PEditar and PApagar all True and ignores SoLeitura. SoLeitura True alone
        ''' gives Visivel True but AcessoTotal False, while the three write flags True with
        ''' SoLeitura False give both True.
        ''' </summary>
        Public ReadOnly Property AcessoTotal() As Boolean
            Get
                Return _PApagar AndAlso _PEditar AndAlso _PCriar
            End Get
        End Property

        Public Sub New(ByVal idsubmenu As Integer, ByVal descsubmenu As String, ByVal fkmenupai As Integer, ByVal descmenupai As String, ByVal nomeperfil As String, ByVal pcriar As Boolean, ByVal peditar As Boolean, ByVal papagar As Boolean, ByVal soleitura As Boolean, ByVal codigosubmenu As String)

            ' The parameter names match the properties except for case, and VB ignores case, so
            ' inside this constructor those names mean the parameters. The values must therefore
            ' go to the underscore fields, because idsubmenu = idsubmenu would only reassign the
            ' parameter.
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
