' Holds one row of buffet figures for a parent financial analysis, linked by FK_AnaliseFinanceira:
' own receipts, an 'other' amount with its description, a Generos amount and a Total. The only
' constructor copies all seven values, so instances start populated. Each property is then a plain
' get/set over its field, with no checks or calculations, so zero or negative amounts are kept as
' given.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraBufete
    Private _PK_AnaliseFinanceiraBufete As Integer
    Private _FK_AnaliseFinanceira As Integer
    Private _DescricaoOutras As String
    Private _ReceitasProprias As Double
    Private _Outras As Double
    Private _Generos As Double
    ''' <summary>
    ''' Kept as passed in; changing ReceitasProprias, Outras or Generos afterwards does not update
    ''' it.
    ''' </summary>
    Private _Total As Double

    Public Property PK_AnaliseFinanceiraBufete As Integer
        Get
            Return _PK_AnaliseFinanceiraBufete
        End Get
        Set(ByVal value As Integer)
            _PK_AnaliseFinanceiraBufete = value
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

    Public Property ReceitasProprias As Double
        Get
            Return _ReceitasProprias
        End Get
        Set(ByVal value As Double)
            _ReceitasProprias = value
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

    Public Property Generos As Double
        Get
            Return _Generos
        End Get
        Set(ByVal value As Double)
            _Generos = value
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
    ''' Parameter order matches the field declarations, but four of the seven are Doubles, so
    ''' swapped amounts compile silently and land in the wrong properties.
    ''' </summary>
    Public Sub New(PK_AnaliseFinanceiraBufete As Integer, FK_AnaliseFinanceira As Integer, DescricaoOutras As String, ReceitasProprias As Double, Outras As Double, Generos As Double, Total As Double)
        _PK_AnaliseFinanceiraBufete = PK_AnaliseFinanceiraBufete
        _FK_AnaliseFinanceira = FK_AnaliseFinanceira
        _DescricaoOutras = DescricaoOutras
        _ReceitasProprias = ReceitasProprias
        _Outras = Outras
        _Generos = Generos
        _Total = Total
    End Sub
End Class
End Namespace
