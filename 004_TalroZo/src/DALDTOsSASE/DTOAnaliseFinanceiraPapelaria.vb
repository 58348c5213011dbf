' Holds one row of stationery-related figures for a parent financial analysis: school material,
' Produto, library, prizes, an 'other' amount with its text, and a Total. Every value is supplied
' through the single constructor and then read or replaced through plain properties. Nothing is
' computed or validated.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraPapelaria
    ''' <summary>
    ''' The key field and its property are named PK_AnaliseFinanceiraProdutos rather than after the
    ''' class, so code that reads the key must use that name.
    ''' </summary>
    Private _PK_AnaliseFinanceiraProdutos As Integer
    Private _FK_AnaliseFinanceira As Integer
    Private _DescricaoOutras As String
    Private _Outras As Double
    Private _MaterialEscolar As Double
    Private _Produto As Double
    Private _Biblioteca As Double
    Private _Premios As Double
    ''' <summary>
    ''' Stored as supplied; no member sums the five amounts into it.
    ''' </summary>
    Private _Total As Double

    Public Property PK_AnaliseFinanceiraProdutos As Integer
        Get
            Return _PK_AnaliseFinanceiraProdutos
        End Get
        Set(ByVal value As Integer)
            _PK_AnaliseFinanceiraProdutos = value
        End Set
    End Property

    Public Property FK_AnaliseFinanceira As Integer
        Get
            Return _FK_AnaliseFinanceira
        End Get
        Set(ByVal value As Integer)
            _FK_AnaliseFinanceira = value
        End Set
    End Property

    Public Property DescricaoOutras As String
        Get
            Return _DescricaoOutras
        End Get
        Set(ByVal value As String)
            _DescricaoOutras = value
        End Set
    End Property

    Public Property MaterialEscolar As Double
        Get
            Return _MaterialEscolar
        End Get
        Set(ByVal value As Double)
            _MaterialEscolar = value
        End Set
    End Property

    Public Property Produto As Double
        Get
            Return _Produto
        End Get
        Set(ByVal value As Double)
            _Produto = value
        End Set
    End Property

    Public Property Outras As Double
        Get
            Return _Outras
        End Get
        Set(ByVal value As Double)
            _Outras = value
        End Set
    End Property

    Public Property Biblioteca As Double
        Get
            Return _Biblioteca
        End Get
        Set(ByVal value As Double)
            _Biblioteca = value
        End Set
    End Property

    Public Property Premios As Double
        Get
            Return _Premios
        End Get
        Set(ByVal value As Double)
            _Premios = value
        End Set
    End Property

    Public Property Total As Double
        Get
            Return _Total
        End Get
        Set(ByVal value As Double)
            _Total = value
        End Set
    End Property

    ''' <summary>
    ''' produto is the last parameter, after Total, while _Produto is declared before _Biblioteca. A
    ''' positional caller must follow this signature, and because all amounts are Doubles a
    ''' misplaced one compiles and lands in the wrong property.
    ''' </summary>
    Public Sub New(PK_AnaliseFinanceiraProdutos As Integer, FK_AnaliseFinanceira As Integer, DescricaoOutras As String, Outras As Double, MaterialEscolar As Double, Biblioteca As Double, Premios As Double, Total As Double, produto As Double)
        _PK_AnaliseFinanceiraProdutos = PK_AnaliseFinanceiraProdutos
        _FK_AnaliseFinanceira = FK_AnaliseFinanceira
        _DescricaoOutras = DescricaoOutras
        _Outras = Outras
        _MaterialEscolar = MaterialEscolar
        _Biblioteca = Biblioteca
        _Premios = Premios
        _Produto = produto
        _Total = Total
    End Sub
End Class
End Namespace
