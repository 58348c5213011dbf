' Holds one Pessoal entry with seven field-backed properties and three public auto-properties
' whose names begin with an underscore. A single ten-argument constructor fills all ten, with no
' checks or default values. The field-backed values go through their setters and the
' auto-properties are assigned directly.
Namespace DALDTOs
    Partial Public Class DTOListaPessoal

        Private _PK_Pessoal As Int32
        Private _NumProcesso As Int32
        Private _Nome As String
        ''' <summary>
        ''' Docente is a String, not a Boolean, so whatever text the caller passes is kept.
        ''' </summary>
        Private _Docente As String
        ''' <summary>
        ''' NIF and e-mail are kept as text exactly as passed, and no format is checked.
        ''' </summary>
        Private _NIF_Funcionario As String
        Private _E_Mail As String
        ''' <summary>
        ''' Campo_Extra is a String, while _CampoExtra2 below is a Boolean despite the similar name.
        ''' </summary>
        Private _Campo_Extra As String
        ''' <summary>
        ''' These public auto-properties are reached by callers under exactly these underscore
        ''' names, so renaming one means changing every caller.
        ''' </summary>
        Public Property _FuncionarioAtivo As Boolean
        Public Property _EmailInstitucional As String
        Public Property _CampoExtra2 As Boolean

        ''' <summary>
        ''' PK_Pessoal
        ''' </summary>
        Public Property PK_Pessoal() As Int32
            Get
                Return _PK_Pessoal
            End Get
            Set(ByVal value As Int32)
                _PK_Pessoal = value
            End Set
        End Property

        ''' <summary>
        ''' Numero de Processo
        ''' </summary>
        Public Property NumProcesso() As Int32
            Get
                Return _NumProcesso
            End Get
            Set(ByVal value As Int32)
                _NumProcesso = value
            End Set
        End Property

        ''' <summary>
        ''' Nome
        ''' </summary>
        Public Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal value As String)
                _Nome = value
            End Set
        End Property

        ''' <summary>
        ''' Docente
        ''' </summary>
        Public Property Docente() As String
            Get
                Return _Docente
            End Get
            Set(ByVal value As String)
                _Docente = value
            End Set
        End Property

        ''' <summary>
        ''' NIF_Funcionario
        ''' </summary>
        Public Property NIF_Funcionario() As String
            Get
                Return _NIF_Funcionario
            End Get
            Set(ByVal value As String)
                _NIF_Funcionario = value
            End Set
        End Property

        ''' <summary>
        ''' E_Mail
        ''' </summary>
        Public Property E_Mail() As String
            Get
                Return _E_Mail
            End Get
            Set(ByVal value As String)
                _E_Mail = value
            End Set
        End Property

        ''' <summary>
        ''' Campo_Extra
        ''' </summary>
        Public Property Campo_Extra() As String
            Get
                Return _Campo_Extra
            End Get
            Set(ByVal value As String)
                _Campo_Extra = value
            End Set
        End Property

        ''' <summary>
        ''' Constrói um objeto DTO com a informação para importação/exportação de trabalhadores
        ''' </summary>
        ''' <remarks>Construtor da classe</remarks>
        Public Sub New(ByVal PKPessoal As Integer, ByVal NumProc As Integer, ByVal NomeFuncionario As String, ByVal PessoalDocente As String, ByVal NIFFuncionario As String, ByVal EMail As String, ByVal CampoExtra As String, ByVal FuncionarioAtivo As Boolean, ByVal EmailInstitucional As String, ByVal CampoExtra2 As Boolean)

            ' The first seven values are assigned through the property setters, so any logic later
            ' added to those setters also runs during construction.
            Me.PK_Pessoal = PKPessoal
            Me.NumProcesso = NumProc
            Me.Nome = NomeFuncionario
            Me.Docente = PessoalDocente
            Me.NIF_Funcionario = NIFFuncionario
            Me.E_Mail = EMail
            Me.Campo_Extra = CampoExtra

            ' These three assign the auto-properties directly.
            Me._FuncionarioAtivo = FuncionarioAtivo
            Me._EmailInstitucional = EmailInstitucional
            Me._CampoExtra2 = CampoExtra2
        End Sub

    End Class
End Namespace
