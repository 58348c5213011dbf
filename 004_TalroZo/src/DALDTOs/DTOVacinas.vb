' Three small lookup records: a vaccine type with a mandatory flag, a user type with a numeric
' code and description, and a row mapping an ID_VacinaWinga and name to FK_Vacina. Each exposes
' pass-through properties over private fields set by a single constructor.
Namespace DALDTOs
    ''' <summary>
    ''' Holds a vaccine type's key, name and whether it is marked mandatory.
    ''' </summary>
    Public Class DTOTiposVacina

        Private _PK_TipoVacina As Integer
        Private _Vacina As String
        Private _Obrigatoria As Boolean

        Public Property PK_TipoVacina() As Integer
            Get
                Return _PK_TipoVacina
            End Get
            Set(ByVal value As Integer)
                _PK_TipoVacina = value
            End Set
        End Property

        Public Property Vacina() As String
            Get
                Return _Vacina
            End Get
            Set(ByVal value As String)
                _Vacina = value
            End Set
        End Property

        Public Property Obrigatoria() As Boolean
            Get
                Return _Obrigatoria
            End Get
            Set(ByVal value As Boolean)
                _Obrigatoria = value
            End Set
        End Property

        ''' <summary>
        ''' NomeVacina is stored as Vacina and VacObrigatoria as Obrigatoria, with no checks.
        ''' </summary>
        Public Sub New(PKTipoVacina As Integer, NomeVacina As String, VacObrigatoria As Boolean)
            _PK_TipoVacina = PKTipoVacina
            _Vacina = NomeVacina
            _Obrigatoria = VacObrigatoria
        End Sub
    End Class

    ''' <summary>
    ''' Holds a user type's key, its numeric Tipo code and its description text.
    ''' </summary>
    Public Class DTOTipoUtilizador

        Private _PK_TipoUtilizador As Integer
        Private _Tipo As Integer
        Private _Descricao As String

        Public Property PK_TipoUtilizador() As Integer
            Get
                Return _PK_TipoUtilizador
            End Get
            Set(ByVal value As Integer)
                _PK_TipoUtilizador = value
            End Set
        End Property

        Public Property Tipo() As Integer
            Get
                Return _Tipo
            End Get
            Set(ByVal value As Integer)
                _Tipo = value
            End Set
        End Property

        Public Property Descricao() As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property

        ''' <summary>
        ''' The Nome argument is stored as Descricao, not in a separate name field.
        ''' </summary>
        Public Sub New(PKTipoUtilizador As Integer, TipoUtil As Integer, Nome As String)
            _PK_TipoUtilizador = PKTipoUtilizador
            _Tipo = TipoUtil
            _Descricao = Nome
        End Sub
    End Class

    ''' <summary>
    ''' Holds a key, an ID_VacinaWinga value and its name, alongside an FK_Vacina key value.
    ''' </summary>
    Public Class DTOTipoVacinasWinga

        Private _PK_TipoVacinaWinga As Integer
        Private _ID_VacinaWinga As Integer
        Private _VacinaWinga As String
        Private _FK_Vacina As Integer

        Public Property PK_TipoVacinaWinga() As Integer
            Get
                Return _PK_TipoVacinaWinga
            End Get
            Set(ByVal value As Integer)
                _PK_TipoVacinaWinga = value
            End Set
        End Property

        Public Property ID_VacinaWinga() As Integer
            Get
                Return _ID_VacinaWinga
            End Get
            Set(ByVal value As Integer)
                _ID_VacinaWinga = value
            End Set
        End Property

        Public Property VacinaWinga() As String
            Get
                Return _VacinaWinga
            End Get
            Set(ByVal value As String)
                _VacinaWinga = value
            End Set
        End Property

        Public Property FK_Vacina() As Integer
            Get
                Return _FK_Vacina
            End Get
            Set(ByVal value As Integer)
                _FK_Vacina = value
            End Set
        End Property

        ''' <summary>
        ''' Vacina becomes VacinaWinga and FKVacina becomes FK_Vacina. Arguments are positional
        ''' integers and a string, so order matters.
        ''' </summary>
        Public Sub New(PKTipoVacinaWinga As Integer, IDVacinaWinga As Integer, Vacina As String, FKVacina As Integer)
            _PK_TipoVacinaWinga = PKTipoVacinaWinga
            _ID_VacinaWinga = IDVacinaWinga
            _VacinaWinga = Vacina
            _FK_Vacina = FKVacina
        End Sub
    End Class

End Namespace
