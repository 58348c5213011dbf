' Defines two sector types: DTOSectorComGrupo extends DTOSector with a group name, and
' DTOSectorDisponibilidade pairs a sector key and name with an availability flag and a separate
' IdSetor. Both take all their values through their constructors.
Namespace DALDTOsSASE
Public Class DTOSectorComGrupo
    Inherits DTOSector
    Private _GrupoSector As String


    Public Sub New(ByVal PKSector As Integer, ByVal AbreviaturaSector As String, ByVal NomeSector As String, ByVal TipoSector As String, ByVal GrupoSector As String)
        ' The first four arguments go to the DTOSector constructor unchanged; only GrupoSector is
        ' stored by this class.
        MyBase.New(PKSector, AbreviaturaSector, NomeSector, TipoSector)
        _GrupoSector = GrupoSector
    End Sub

#Region "Gets & Sets"

    Public Property GrupoSector() As String
        Get
            Return _GrupoSector
        End Get
        Set(ByVal value As String)
            _GrupoSector = value
        End Set
    End Property

#End Region

End Class


Public Class DTOSectorDisponibilidade
    Private _PK_Sector As Integer
    Private _Nome_Sector As String
    Private _Disponivel As Boolean
    ''' <summary>
    ''' Public field, set separately from PK_Sector; the two integers are independent and the
    ''' constructor does not copy one into the other.
    ''' </summary>
    Public IdSetor As Integer

    Public Property PK_Sector() As Integer
        Get
            Return _PK_Sector
        End Get

        Set(ByVal value As Integer)
            _PK_Sector = value
        End Set
    End Property

    Public Property Nome_Sector() As String
        Get
            Return _Nome_Sector
        End Get

        Set(ByVal value As String)
            _Nome_Sector = value
        End Set
    End Property

    Public Property Disponivel() As Boolean
        Get
            Return _Disponivel
        End Get

        Set(ByVal value As Boolean)
            _Disponivel = value
        End Set
    End Property

    ''' <summary>
    ''' Disponivel is stored as given; nothing here recomputes or checks it.
    ''' </summary>
    Public Sub New(ByVal PKSector As Integer, ByVal NomeSector As String, ByVal Disponivel As Boolean, ByVal IdSetor As Integer)
        Me._PK_Sector = PKSector
        Me._Nome_Sector = NomeSector
        Me._Disponivel = Disponivel
        Me.IdSetor = IdSetor
    End Sub

End Class
End Namespace
