' Holds one row of values per person as plain read-write properties set after default
' construction. No member is derived from another, so Desconto is stored as given rather than
' computed from Tributavel and Taxa.
Namespace DALDTOs
Public Class DTORelacaoDescontos
    Private _Nome As String
    ''' <summary>
    ''' Numero is a String, separate from the Integer IdFuncionario, so leading zeros or non-digit
    ''' text survive as given.
    ''' </summary>
    Private _Numero As String
    Private _Tributavel As Double
    Private _Desconto As Double
    Private _IdFuncionario As Integer
    Private _Taxa As Double
    ''' <summary>
    ''' TaxaExtraSN is a Double, so it holds any numeric value rather than a two-state flag; if
    ''' never set it reads 0.
    ''' </summary>
    Private _TaxaExtraSN As Double

    Public Property Nome As String
        Get
            Return _Nome
        End Get
        Set(value As String)
            _Nome = value
        End Set
    End Property

    Public Property Numero As String
        Get
            Return _Numero
        End Get
        Set(value As String)
            _Numero = value
        End Set
    End Property

    Public Property Tributavel As Double
        Get
            Return _Tributavel
        End Get
        Set(value As Double)
            _Tributavel = value
        End Set
    End Property

    Public Property Desconto As Double
        Get
            Return _Desconto
        End Get
        Set(value As Double)
            _Desconto = value
        End Set
    End Property

    Public Property IdFuncionario As Integer
        Get
            Return _IdFuncionario
        End Get
        Set(value As Integer)
            _IdFuncionario = value
        End Set
    End Property

    Public Property Taxa As Double
        Get
            Return _Taxa
        End Get
        Set(value As Double)
            _Taxa = value
        End Set
    End Property

    Public Property TaxaExtraSN As Double
        Get
            Return _TaxaExtraSN
        End Get
        Set(value As Double)
            _TaxaExtraSN = value
        End Set
    End Property
End Class
End Namespace
