' Holds one convention entry as a key, a numeric code and a name; with no parameterless
' constructor, every instance is built through the three-value constructor.
Namespace DALDTOs
Public Class DTOConvencaoMedicos

    Private _PK_Convencao As Integer
    Private _Tipo As Integer
    Private _Convencao As String
    Public Property PK_Convencao() As Integer
        Get
            Return _PK_Convencao
        End Get
        Set(ByVal Value As Integer)
            _PK_Convencao = Value
        End Set
    End Property
    Public Property Tipo() As Integer
        Get
            Return _Tipo
        End Get
        Set(ByVal Value As Integer)
            _Tipo = Value
        End Set
    End Property
    Public Property Convencao() As String
        Get
            Return _Convencao
        End Get
        Set(ByVal Value As String)
            _Convencao = Value
        End Set
    End Property
    ''' <summary>
    ''' The CodigoConvencao argument is stored in Tipo, so code that needs the code must read Tipo.
    ''' </summary>
    Public Sub New(ByVal PKConvencao As Integer, ByVal CodigoConvencao As Integer, ByVal NomeConvencao As String)
        _PK_Convencao = PKConvencao
        _Tipo = CodigoConvencao
        _Convencao = NomeConvencao
    End Sub
End Class
End Namespace
