' Holds one row of school-insurance figures for a parent financial analysis. It has accident
' amounts per school level from pre-school through secondary, an insurance premium, travel
' insurance, an 'other' amount with its description, and a Total. The single constructor copies
' every value in declaration order. The properties are plain get/set pairs with no validation, so
' negative or mismatched amounts are stored as given.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraSeguroEscolar
    Private _PK_AnaliseFinanceiraSeguroEscolar As Integer
    Private _FK_AnaliseFinanceira As Integer
    Private _DescricaoOutras As String
    Private _Outras As Double
    ''' <summary>
    ''' One accident amount per level, five in all. Levels are fixed fields rather than a
    ''' collection, so adding a level means a new field, property and constructor parameter.
    ''' </summary>
    Private _AcidentesPreEscolar As Double
    Private _AcidentesPrimeiroCiclo As Double
    Private _AcidentesSegundoCiclo As Double
    Private _AcidentesTerceiroCiclo As Double
    Private _AcidentesSecundario As Double
    Private _PremioSeguro As Double
    Private _SeguroViagens As Double
    ''' <summary>
    ''' Not computed from the accident, premium, travel or 'other' amounts; if those change through
    ''' their setters, Total keeps its earlier value.
    ''' </summary>
    Private _Total As Double

    Public Property PK_AnaliseFinanceiraSeguroEscolar As Integer
        Get
            Return _PK_AnaliseFinanceiraSeguroEscolar
        End Get
        Set(ByVal value As Integer)
            _PK_AnaliseFinanceiraSeguroEscolar = value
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

    Public Property AcidentesPreEscolar As Double
        Get
            Return _AcidentesPreEscolar
        End Get
        Set(ByVal value As Double)
            _AcidentesPreEscolar = value
        End Set
    End Property

    Public Property AcidentesPrimeiroCiclo As Double
        Get
            Return _AcidentesPrimeiroCiclo
        End Get
        Set(ByVal value As Double)
            _AcidentesPrimeiroCiclo = value
        End Set
    End Property

    Public Property AcidentesSegundoCiclo As Double
        Get
            Return _AcidentesSegundoCiclo
        End Get
        Set(ByVal value As Double)
            _AcidentesSegundoCiclo = value
        End Set
    End Property

    Public Property AcidentesTerceiroCiclo As Double
        Get
            Return _AcidentesTerceiroCiclo
        End Get
        Set(ByVal value As Double)
            _AcidentesTerceiroCiclo = value
        End Set
    End Property

    Public Property AcidentesSecundario As Double
        Get
            Return _AcidentesSecundario
        End Get
        Set(ByVal value As Double)
            _AcidentesSecundario = value
        End Set
    End Property

    Public Property PremioSeguro As Double
        Get
            Return _PremioSeguro
        End Get
        Set(ByVal value As Double)
            _PremioSeguro = value
        End Set
    End Property

    Public Property SeguroViagens As Double
        Get
            Return _SeguroViagens
        End Get
        Set(ByVal value As Double)
            _SeguroViagens = value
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
    ''' Parameters follow field order exactly, with nine Doubles from Outras to Total in a row.
    ''' Because they share a type, swapping two, such as AcidentesSegundoCiclo and
    ''' AcidentesTerceiroCiclo, compiles and stores each in the other's property.
    ''' </summary>
    Public Sub New(PK_AnaliseFinanceiraSeguroEscolar As Integer, FK_AnaliseFinanceira As Integer, DescricaoOutras As String, Outras As Double, AcidentesPreEscolar As Double, AcidentesPrimeiroCiclo As Double, AcidentesSegundoCiclo As Double, AcidentesTerceiroCiclo As Double, AcidentesSecundario As Double, PremioSeguro As Double, SeguroViagens As Double, Total As Double)
        _PK_AnaliseFinanceiraSeguroEscolar = PK_AnaliseFinanceiraSeguroEscolar
        _FK_AnaliseFinanceira = FK_AnaliseFinanceira
        _DescricaoOutras = DescricaoOutras
        _Outras = Outras
        _AcidentesPreEscolar = AcidentesPreEscolar
        _AcidentesPrimeiroCiclo = AcidentesPrimeiroCiclo
        _AcidentesSegundoCiclo = AcidentesSegundoCiclo
        _AcidentesTerceiroCiclo = AcidentesTerceiroCiclo
        _AcidentesSecundario = AcidentesSecundario
        _PremioSeguro = PremioSeguro
        _SeguroViagens = SeguroViagens
        _Total = Total
    End Sub
End Class
End Namespace
