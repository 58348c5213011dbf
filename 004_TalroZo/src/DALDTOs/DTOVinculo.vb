' Holds one vínculo record: its key, numeric code, name, and a MISI description and code. Values
' are stored as passed, unchecked.
Namespace DALDTOs
Public Class DTOVinculo
    Private _PK_Vinculo As Integer
    Public Property PK_Vinculo() As Integer
        Get
            Return _PK_Vinculo
        End Get
        Set(value As Integer)
            _PK_Vinculo = value
        End Set
    End Property

    Private _CodVinculo As Integer
    Public Property CodVinculo() As Integer
        Get
            Return _CodVinculo
        End Get
        Set(value As Integer)
            _CodVinculo = value
        End Set
    End Property

    Private _Vinculo As String
    Public Property Vinculo() As String
        Get
            Return _Vinculo
        End Get
        Set(value As String)
            _Vinculo = value
        End Set
    End Property

    ''' <summary>
    ''' _DescricaoMISI and _CodigoMISI are public auto-implemented properties, not fields. The
    ''' constructor sets them through their setters, while the first three values go straight to
    ''' backing fields.
    ''' </summary>
    Public Property _DescricaoMISI As String

    Public Property _CodigoMISI As Integer

    Public Sub New(ByVal PKVinculo As Integer, ByVal CodigoVinculo As Integer, ByVal NomeVinculo As String, ByVal DescricaoMISI As String, ByVal CodigoMISI As Integer)
        _PK_Vinculo = PKVinculo
        _CodVinculo = CodigoVinculo
        _Vinculo = NomeVinculo
        _DescricaoMISI = DescricaoMISI
        _CodigoMISI = CodigoMISI
    End Sub

End Class
End Namespace
