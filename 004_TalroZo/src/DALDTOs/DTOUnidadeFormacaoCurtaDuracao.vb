' Carries a short-duration training unit's code, referential, area and level. One constructor sets
' all four, and an empty one serves callers that fill the properties afterwards.
Namespace DALDTOs
Public Class DTOUnidadeFormacaoCurtaDuracao

    Private _Codigo As String
    ''' <summary>
    ''' CodigoReferencia reads and writes _Codigo, and Referencial below uses _Referencia, so these
    ''' property names differ from their fields.
    ''' </summary>
    Public Property CodigoReferencia() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property

    Private _Referencia As String
    Public Property Referencial() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Private _Area As String
    Public Property Area() As String
        Get
            Return _Area
        End Get
        Set(ByVal value As String)
            _Area = value
        End Set
    End Property

    Private _Nivel As Integer
    Public Property Nivel() As Integer
        Get
            Return _Nivel
        End Get
        Set(ByVal value As Integer)
            _Nivel = value
        End Set
    End Property
    Public Sub New(ByVal Codigo As String, ByVal Referencia As String, ByVal Area As String, ByVal UFCDNivel As Integer)
        _Codigo = Codigo
        _Referencia = Referencia
        _Area = Area
        _Nivel = UFCDNivel
    End Sub

    ''' <summary>
    ''' Leaves the three strings as Nothing and Nivel as 0 until the properties are set.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
End Namespace
