' Records one access session of a user: record key, user key, user type and name, IP address,
' entry and exit times kept as text, and notes. The full constructor fills every field. The
' shorter one chains to it with an empty note, so both leave the object fully set.
Namespace DALDTOs

    Public Class DTOControloAcesso
        Private _PK_ControloAcesso As Int32
        Private _FK_Utilizador As Int32
        Private _Tipo_Utilizador As String
        Private _Nome_Utilizador As String
        Private _Endereco_IP As String
        ''' <summary>
        ''' Entry and exit are strings, so their format is whatever the caller supplies, and no date
        ''' parsing or ordering check happens here.
        ''' </summary>
        Private _Data_Entrada As String
        Private _Data_Saida As String
        ''' <summary>
        ''' Unlike the private fields above, this is a public auto-property, so callers read and
        ''' write _Observacoes directly. There is no Observacoes wrapper.
        ''' </summary>
        Public Property _Observacoes As String

        Public Property PK_ControloAcesso() As Int32
            Get
                Return _PK_ControloAcesso
            End Get
            Set(ByVal Value As Int32)
                _PK_ControloAcesso = Value
            End Set
        End Property
        Public Property FK_Utilizador() As Int32
            Get
                Return _FK_Utilizador
            End Get
            Set(ByVal Value As Int32)
                _FK_Utilizador = Value
            End Set
        End Property
        Public Property Tipo_Utilizador() As String
            Get
                Return _Tipo_Utilizador
            End Get
            Set(ByVal Value As String)
                _Tipo_Utilizador = Value
            End Set
        End Property
        Public Property Nome_Utilizador() As String
            Get
                Return _Nome_Utilizador
            End Get
            Set(ByVal Value As String)
                _Nome_Utilizador = Value
            End Set
        End Property
        Public Property Endereco_IP() As String
            Get
                Return _Endereco_IP
            End Get
            Set(ByVal Value As String)
                _Endereco_IP = Value
            End Set
        End Property
        Public Property Data_Entrada() As String
            Get
                Return _Data_Entrada
            End Get
            Set(ByVal Value As String)
                _Data_Entrada = Value
            End Set
        End Property
        Public Property Data_Saida() As String
            Get
                Return _Data_Saida
            End Get
            Set(ByVal Value As String)
                _Data_Saida = Value
            End Set
        End Property


        Public Sub New(ByVal PKControloAcesso As Int32, ByVal FKUtilizador As Int32, ByVal TipoUtilizador As String, ByVal NomeUtilizador As String, ByVal EnderecoIP As String, ByVal DataEntrada As String, ByVal DataSaida As String, ByVal Observacoes As String)
            _PK_ControloAcesso = PKControloAcesso
            _FK_Utilizador = FKUtilizador
            _Tipo_Utilizador = TipoUtilizador
            _Nome_Utilizador = NomeUtilizador
            _Endereco_IP = EnderecoIP
            _Data_Entrada = DataEntrada
            _Data_Saida = DataSaida
            _Observacoes = Observacoes
        End Sub


        ''' <summary>The access as part 009 lists it, without observations.</summary>
        Public Sub New(ByVal PKControloAcesso As Int32, ByVal FKUtilizador As Int32, ByVal TipoUtilizador As String, ByVal NomeUtilizador As String, ByVal EnderecoIP As String, ByVal DataEntrada As String, ByVal DataSaida As String)
            ' Chaining keeps a single assignment path, so any field the full constructor fills is
            ' also filled for callers of this form.
            Me.New(PKControloAcesso, FKUtilizador, TipoUtilizador, NomeUtilizador, EnderecoIP, DataEntrada, DataSaida, "")
        End Sub

    End Class

End Namespace
