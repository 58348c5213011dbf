' Describes one sector by key, abbreviation, name and type. Each value is held in a private field
' behind a pass-through property, and the single four-argument constructor sets all of them.
Namespace DALDTOsSASE
Public Class DTOSector
#Region "Properties"

    Private _PK_Sector As Integer
    Public Property PK_Sector() As Integer
        Get
            Return _PK_Sector
        End Get
        Set(ByVal value As Integer)
            _PK_Sector = value
        End Set
    End Property

    Private _Abreviatura_Sector As String
    Public Property Abreviatura_Sector() As String
        Get
            Return _Abreviatura_Sector
        End Get
        Set(ByVal value As String)
            _Abreviatura_Sector = value
        End Set
    End Property

    Private _Nome_Sector As String
    Public Property Nome_Sector() As String
        Get
            Return _Nome_Sector
        End Get
        Set(ByVal value As String)
            _Nome_Sector = value
        End Set
    End Property

    Private _Tipo_Sector As String
    Public Property Tipo_Sector() As String
        Get
            Return _Tipo_Sector
        End Get
        Set(ByVal value As String)
            _Tipo_Sector = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' AbreviaturaSector, NomeSector and TipoSector are all String, so a positional call that swaps
    ''' them compiles. None of them is trimmed or checked for Nothing before being stored.
    ''' </summary>
    Public Sub New(ByVal PKSector As Integer, ByVal AbreviaturaSector As String, ByVal NomeSector As String, ByVal TipoSector As String)
        _PK_Sector = PKSector
        _Abreviatura_Sector = AbreviaturaSector
        _Nome_Sector = NomeSector
        _Tipo_Sector = TipoSector
    End Sub
End Class
End Namespace
