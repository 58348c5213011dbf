' Holds one row of a per-category breakdown shaped like DTOBalSocialQuadro3 but with only three
' band pairs: UniaoEuropeia, CPLP and Outros. Each pair is split into _M and _F Integer counts,
' and the row also carries three totals and an attached list of DTODadosFuncIdentificacao. The
' single constructor assigns each of its twelve arguments to the matching private field, and the
' properties read and write those fields directly. Nothing is summed or validated inside the
' class.
Imports TalroZo.DALDTOs

Namespace DALDTOsPESSOAL
''' <summary>
''' With only the twelve-argument constructor declared, no parameterless constructor exists, so
''' every instance is built with all its values supplied at once.
''' </summary>
Public Class DTOBalSocialQuadro5
    Private _PK_Categoria As Integer
    Private _Nome_Categoria As String
    Private _UniaoEuropeia_M As Integer
    Private _UniaoEuropeia_F As Integer
    Private _CPLP_M As Integer
    Private _CPLP_F As Integer
    Private _Outros_M As Integer
    Private _Outros_F As Integer
    ''' <summary>
    ''' Totals are stored as passed. With UniaoEuropeiaM = 4, CPLPM = 1, OutrosM = 2 and TotalM = 7,
    ''' Total_M reads 7 only because the caller summed correctly; a TotalM of 0 would be kept as 0
    ''' just the same.
    ''' </summary>
    Private _Total_M As Integer
    Private _Total_F As Integer
    Private _Total_Total As Integer

    ''' <summary>
    ''' Keeps the caller's list reference without copying it; a Nothing argument is stored and
    ''' returned unchanged by Lista_Pessoal.
    ''' </summary>
    Private _Lista_Pessoal As List(Of DTODadosFuncIdentificacao)

    Public Property PK_Categoria() As Integer
        Get
            Return Me._PK_Categoria
        End Get
        Set(ByVal value As Integer)
            Me._PK_Categoria = value
        End Set
    End Property

    Public Property Nome_Categoria() As String
        Get
            Return Me._Nome_Categoria
        End Get
        Set(ByVal value As String)
            Me._Nome_Categoria = value
        End Set
    End Property

    Public Property UniaoEuropeia_M() As Integer
        Get
            Return Me._UniaoEuropeia_M
        End Get
        Set(ByVal value As Integer)
            Me._UniaoEuropeia_M = value
        End Set
    End Property

    Public Property UniaoEuropeia_F() As Integer
        Get
            Return Me._UniaoEuropeia_F
        End Get
        Set(ByVal value As Integer)
            Me._UniaoEuropeia_F = value
        End Set
    End Property

    Public Property CPLP_M() As Integer
        Get
            Return Me._CPLP_M
        End Get
        Set(ByVal value As Integer)
            Me._CPLP_M = value
        End Set
    End Property

    Public Property CPLP_F() As Integer
        Get
            Return Me._CPLP_F
        End Get
        Set(ByVal value As Integer)
            Me._CPLP_F = value
        End Set
    End Property

    Public Property Outros_M() As Integer
        Get
            Return Me._Outros_M
        End Get
        Set(ByVal value As Integer)
            Me._Outros_M = value
        End Set
    End Property

    Public Property Outros_F() As Integer
        Get
            Return Me._Outros_F
        End Get
        Set(ByVal value As Integer)
            Me._Outros_F = value
        End Set
    End Property

    Public Property Total_M() As Integer
        Get
            Return Me._Total_M
        End Get
        Set(ByVal value As Integer)
            Me._Total_M = value
        End Set
    End Property

    Public Property Total_F() As Integer
        Get
            Return Me._Total_F
        End Get
        Set(ByVal value As Integer)
            Me._Total_F = value
        End Set
    End Property

    Public Property Total_Total() As Integer
        Get
            Return Me._Total_Total
        End Get
        Set(ByVal value As Integer)
            Me._Total_Total = value
        End Set
    End Property

    Public Property Lista_Pessoal() As List(Of DTODadosFuncIdentificacao)
        Get
            Return Me._Lista_Pessoal
        End Get
        Set(ByVal value As List(Of DTODadosFuncIdentificacao))
            Me._Lista_Pessoal = value
        End Set
    End Property


    ''' <summary>
    ''' Arguments are positional and mostly Integer, so the order must be matched exactly:
    ''' UniaoEuropeia, CPLP, Outros, each M then F, then TotalM, TotalF, TotalTotal. A swapped pair
    ''' compiles without any error.
    ''' </summary>
    Sub New(PKCategoria As Integer, NomeCategoria As String,
            UniaoEuropeiaM As Integer, UniaoEuropeiaF As Integer,
            CPLPM As Integer, CPLPF As Integer, OutrosM As Integer, OutrosF As Integer, TotalM As Integer, TotalF As Integer,
            TotalTotal As Integer, ListaPessoal As List(Of DTODadosFuncIdentificacao))

        Me._PK_Categoria = PKCategoria
        Me._Nome_Categoria = NomeCategoria
        Me._UniaoEuropeia_M = UniaoEuropeiaM
        Me._UniaoEuropeia_F = UniaoEuropeiaF
        Me._CPLP_M = CPLPM
        Me._CPLP_F = CPLPF
        Me._Outros_M = OutrosM
        Me._Outros_F = OutrosF
        Me._Total_M = TotalM
        Me._Total_F = TotalF
        Me._Total_Total = TotalTotal
        Me._Lista_Pessoal = ListaPessoal


    End Sub


End Class
End Namespace
