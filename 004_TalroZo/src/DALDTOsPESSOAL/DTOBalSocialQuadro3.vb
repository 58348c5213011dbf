' Carries one row of a per-category breakdown: a category key and name, nine pairs of Integer
' counts with _M and _F suffixes for the bands Menos5Anos through Mais40, three totals, and an
' attached list of DTODadosFuncIdentificacao records. The single constructor copies each argument
' into its private field in declaration order, and the read/write properties then expose those
' fields unchanged. The class computes nothing: it does no summing, no validation and no
' defaulting beyond what the constructor receives. Whoever builds the row is therefore responsible
' for keeping it consistent.
Imports TalroZo.DALDTOs

Namespace DALDTOsPESSOAL
''' <summary>
''' Because only a constructor with parameters is declared, Visual Basic generates no parameterless
''' one, so every instance must be created with all 24 arguments. Code that wants an empty instance
''' to fill later through the setters has to pass zeros and Nothing explicitly.
''' </summary>
Public Class DTOBalSocialQuadro3
    ''' <summary>
    ''' Key of the category this row describes; it is only stored, never looked up or checked here,
    ''' so zero or a duplicate key is kept exactly as given.
    ''' </summary>
    Private _PK_Categoria As Integer
    Private _Nome_Categoria As String
    ''' <summary>
    ''' First of the nine band pairs; each pair holds one _M and one _F count, and the bands run in
    ''' field order from Menos5Anos through Ano59, Ano1014 and so on to Mais40. Counts are plain
    ''' Integer with no lower bound, so negative values pass through unchanged.
    ''' </summary>
    Private _Menos5Anos_M As Integer
    Private _Menos5Anos_F As Integer
    Private _Ano59_M As Integer
    Private _Ano59_F As Integer
    Private _Ano1014_M As Integer
    Private _Ano1014_F As Integer
    Private _Ano1519_M As Integer
    Private _Ano1519_F As Integer
    Private _Ano2024_M As Integer
    Private _Ano2024_F As Integer
    Private _Ano2529_M As Integer
    Private _Ano2529_F As Integer
    Private _Ano3034_M As Integer
    Private _Ano3034_F As Integer
    Private _Ano3539_M As Integer
    Private _Ano3539_F As Integer
    Private _Mais40_M As Integer
    Private _Mais40_F As Integer
    ''' <summary>
    ''' Totals are stored, not derived. If a caller passes Menos5AnosM = 2, Ano59M = 3, every other
    ''' _M band as 0, and TotalM = 0, then Total_M still reads 0, not 5. Keeping Total_M, Total_F
    ''' and Total_Total equal to the band sums is the caller's job.
    ''' </summary>
    Private _Total_M As Integer
    Private _Total_F As Integer
    Private _Total_Total As Integer
    ''' <summary>
    ''' Holds the reference passed in rather than a copy, so later changes the caller makes to that
    ''' list show up here, and the reverse; Nothing is accepted and kept as is.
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

    Public Property Menos5Anos_M() As Integer
        Get
            Return Me._Menos5Anos_M
        End Get
        Set(ByVal value As Integer)
            Me._Menos5Anos_M = value
        End Set
    End Property

    Public Property Menos5Anos_F() As Integer
        Get
            Return Me._Menos5Anos_F
        End Get
        Set(ByVal value As Integer)
            Me._Menos5Anos_F = value
        End Set
    End Property

    Public Property Ano59_M() As Integer
        Get
            Return Me._Ano59_M
        End Get
        Set(ByVal value As Integer)
            Me._Ano59_M = value
        End Set
    End Property

    Public Property Ano59_F() As Integer
        Get
            Return Me._Ano59_F
        End Get
        Set(ByVal value As Integer)
            Me._Ano59_F = value
        End Set
    End Property

    Public Property Ano1014_M() As Integer
        Get
            Return Me._Ano1014_M
        End Get
        Set(ByVal value As Integer)
            Me._Ano1014_M = value
        End Set
    End Property

    Public Property Ano1014_F() As Integer
        Get
            Return Me._Ano1014_F
        End Get
        Set(ByVal value As Integer)
            Me._Ano1014_F = value
        End Set
    End Property

    Public Property Ano1519_M() As Integer
        Get
            Return Me._Ano1519_M
        End Get
        Set(ByVal value As Integer)
            Me._Ano1519_M = value
        End Set
    End Property

    Public Property Ano1519_F() As Integer
        Get
            Return Me._Ano1519_F
        End Get
        Set(ByVal value As Integer)
            Me._Ano1519_F = value
        End Set
    End Property

    Public Property Ano2024_M() As Integer
        Get
            Return Me._Ano2024_M
        End Get
        Set(ByVal value As Integer)
            Me._Ano2024_M = value
        End Set
    End Property

    Public Property Ano2024_F() As Integer
        Get
            Return Me._Ano2024_F
        End Get
        Set(ByVal value As Integer)
            Me._Ano2024_F = value
        End Set
    End Property

    Public Property Ano2529_M() As Integer
        Get
            Return Me._Ano2529_M
        End Get
        Set(ByVal value As Integer)
            Me._Ano2529_M = value
        End Set
    End Property

    Public Property Ano2529_F() As Integer
        Get
            Return Me._Ano2529_F
        End Get
        Set(ByVal value As Integer)
            Me._Ano2529_F = value
        End Set
    End Property

    Public Property Ano3034_M() As Integer
        Get
            Return Me._Ano3034_M
        End Get
        Set(ByVal value As Integer)
            Me._Ano3034_M = value
        End Set
    End Property

    Public Property Ano3034_F() As Integer
        Get
            Return Me._Ano3034_F
        End Get
        Set(ByVal value As Integer)
            Me._Ano3034_F = value
        End Set
    End Property

    Public Property Ano3539_M() As Integer
        Get
            Return Me._Ano3539_M
        End Get
        Set(ByVal value As Integer)
            Me._Ano3539_M = value
        End Set
    End Property

    Public Property Ano3539_F() As Integer
        Get
            Return Me._Ano3539_F
        End Get
        Set(ByVal value As Integer)
            Me._Ano3539_F = value
        End Set
    End Property

    Public Property Mais40_M() As Integer
        Get
            Return Me._Mais40_M
        End Get
        Set(ByVal value As Integer)
            Me._Mais40_M = value
        End Set
    End Property

    Public Property Mais40_F() As Integer
        Get
            Return Me._Mais40_F
        End Get
        Set(ByVal value As Integer)
            Me._Mais40_F = value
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

    ''' <summary>
    ''' Returns that same list object, so callers that iterate it must allow for Nothing when the
    ''' row was built without a list.
    ''' </summary>
    Public Property Lista_Pessoal() As List(Of DTODadosFuncIdentificacao)
        Get
            Return Me._Lista_Pessoal
        End Get
        Set(ByVal value As List(Of DTODadosFuncIdentificacao))
            Me._Lista_Pessoal = value
        End Set
    End Property

    ''' <summary>
    ''' Parameters follow the field order exactly, and all but NomeCategoria and ListaPessoal are
    ''' Integer. Swapping two neighbouring counts, say Ano59F and Ano1014M, still compiles and
    ''' silently stores the values in the wrong properties; named arguments at the call site guard
    ''' against that.
    ''' </summary>
    Sub New(PKCategoria As Integer, NomeCategoria As String,
            Menos5AnosM As Integer, Menos5AnosF As Integer,
            Ano59M As Integer, Ano59F As Integer,
            Ano1014M As Integer, Ano1014F As Integer,
            Ano1519M As Integer, Ano1519F As Integer,
            Ano2024M As Integer, Ano2024F As Integer,
            Ano2529M As Integer, Ano2529F As Integer,
            Ano3034M As Integer, Ano3034F As Integer,
            Ano3539M As Integer, Ano3539F As Integer,
            Mais40M As Integer, Mais40F As Integer,
            TotalM As Integer, TotalF As Integer, TotalTotal As Integer, ListaPessoal As List(Of DTODadosFuncIdentificacao))

        Me._PK_Categoria = PKCategoria
        Me._Nome_Categoria = NomeCategoria
        Me._Menos5Anos_M = Menos5AnosM
        Me._Menos5Anos_F = Menos5AnosF
        Me._Ano59_M = Ano59M
        Me._Ano59_F = Ano59F
        Me._Ano1014_M = Ano1014M
        Me._Ano1014_F = Ano1014F
        Me._Ano1519_M = Ano1519M
        Me._Ano1519_F = Ano1519F
        Me._Ano2024_M = Ano2024M
        Me._Ano2024_F = Ano2024F
        Me._Ano2529_M = Ano2529M
        Me._Ano2529_F = Ano2529F
        Me._Ano3034_M = Ano3034M
        Me._Ano3034_F = Ano3034F
        Me._Ano3539_M = Ano3539M
        Me._Ano3539_F = Ano3539F
        Me._Mais40_M = Mais40M
        Me._Mais40_F = Mais40F
        ' TotalTotal is taken as given and is never compared with TotalM plus TotalF, so the three
        ' totals can disagree with one another and with the bands.
        Me._Total_M = TotalM
        Me._Total_F = TotalF
        Me._Total_Total = TotalTotal
        Me._Lista_Pessoal = ListaPessoal

    End Sub


End Class
End Namespace
