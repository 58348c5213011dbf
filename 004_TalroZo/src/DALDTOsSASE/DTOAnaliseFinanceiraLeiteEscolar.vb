' Holds one row of school-milk figures for a parent financial analysis: a Leite amount, an 'other'
' amount with its text, and a Total, linked by FK_AnaliseFinanceira. Values go in only through the
' single constructor or the property setters, which store them unchanged and without checks.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraLeiteEscolar
    Private _PK_AnaliseFinanceiraLeiteEscolar As Integer
    Private _FK_AnaliseFinanceira As Integer
    Private _DescricaoOutras As String
    Private _Outras As Double
    Private _Leite As Double
    ''' <summary>
    ''' Not derived from Leite and Outras; it keeps whatever value was last passed or set, for
    ''' example staying at 0 if the caller passes 0 even when Leite is 12.5.
    ''' </summary>
    Private _Total As Double

    Public Property PK_AnaliseFinanceiraLeiteEscolar As Integer
        Get
            Return _PK_AnaliseFinanceiraLeiteEscolar
        End Get
        Set(ByVal value As Integer)
            _PK_AnaliseFinanceiraLeiteEscolar = value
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

    Public Property Outras As Double
        Get
            Return _Outras
        End Get
        Set(ByVal value As Double)
            _Outras = value
        End Set
    End Property

    Public Property Leite As Double
        Get
            Return _Leite
        End Get
        Set(ByVal value As Double)
            _Leite = value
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
    ''' Positional order mirrors the field order; three trailing Doubles mean a swapped Leite and
    ''' Outras still compile.
    ''' </summary>
    Public Sub New(PK_AnaliseFinanceiraLeiteEscolar As Integer, FK_AnaliseFinanceira As Integer, DescricaoOutras As String, Outras As Double, Leite As Double, Total As Double)
        _PK_AnaliseFinanceiraLeiteEscolar = PK_AnaliseFinanceiraLeiteEscolar
        _FK_AnaliseFinanceira = FK_AnaliseFinanceira
        _DescricaoOutras = DescricaoOutras
        _Outras = Outras
        _Leite = Leite
        _Total = Total
    End Sub
End Class
End Namespace
