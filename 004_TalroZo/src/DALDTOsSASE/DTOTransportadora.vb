' Represents one transport company with its key, name and active flag, plus the key and name of
' its transport type copied in, matching DTOTipoTransporte. The constructor sets every field.
Namespace DALDTOsSASE
Public Class DTOTransportadora
#Region "Vars"
    Private _PK_Transportadora As Integer
    Private _Nome_Transportadora As String
    Private _FK_TipoTransporte As Integer
    ''' <summary>
    ''' Kept alongside FK_TipoTransporte; changing one does not update the other, so set both
    ''' together when reassigning the type.
    ''' </summary>
    Private _Nome_TipoTransporte As String
    ''' <summary>
    ''' Only stored; nothing in this class acts on it.
    ''' </summary>
    Private _Transportadora_Activa As Boolean
#End Region

#Region "Gets/Sets"
    Public Property PK_Transportadora() As Integer
        Get
            Return _PK_Transportadora
        End Get
        Set(ByVal value As Integer)
            _PK_Transportadora = value
        End Set
    End Property
    Public Property Nome_Transportadora() As String
        Get
            Return _Nome_Transportadora
        End Get
        Set(ByVal value As String)
            _Nome_Transportadora = value
        End Set
    End Property
    Public Property FK_TipoTransporte() As Integer
        Get
            Return _FK_TipoTransporte
        End Get
        Set(ByVal value As Integer)
            _FK_TipoTransporte = value
        End Set
    End Property
    Public Property Nome_TipoTransporte() As String
        Get
            Return _Nome_TipoTransporte
        End Get
        Set(ByVal value As String)
            _Nome_TipoTransporte = value
        End Set
    End Property
    Public Property Transportadora_Activa() As Boolean
        Get
            Return _Transportadora_Activa
        End Get
        Set(ByVal value As Boolean)
            _Transportadora_Activa = value
        End Set
    End Property
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Order is company key, company name, type key, type name, active flag; keys and names
    ''' alternate, so swapping the two names or the two keys compiles silently.
    ''' </summary>
    Public Sub New(ByVal PKTransportadora As Integer, ByVal NomeTransportadora As String, ByVal FKTipoTransporte As Integer, ByVal NomeTipoTransporte As String, ByVal TransportadoraActiva As Boolean)
        Me._PK_Transportadora = PKTransportadora
        Me._Nome_Transportadora = NomeTransportadora
        Me._FK_TipoTransporte = FKTipoTransporte
        Me._Nome_TipoTransporte = NomeTipoTransporte
        Me._Transportadora_Activa = TransportadoraActiva
    End Sub
#End Region
End Class
End Namespace
