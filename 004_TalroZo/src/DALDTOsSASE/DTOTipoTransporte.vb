' Represents one transport type as a key and a name, both set by the constructor;
' DTOTransportadora carries the same pair as FK_TipoTransporte and Nome_TipoTransporte.
Namespace DALDTOsSASE
Public Class DTOTipoTransporte
#Region "Vars"
    Private _PK_TipoTransporte As Integer
    Private _Nome_TipoTransporte As String
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoTransporte() As Integer
        Get
            Return _PK_TipoTransporte
        End Get
        Set(ByVal value As Integer)
            _PK_TipoTransporte = value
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
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Stored as given, with no check on a missing name or a zero key.
    ''' </summary>
    Public Sub New(ByVal PKTipoTransporte As Integer, ByVal NomeTipoTransporte As String)
        Me._PK_TipoTransporte = PKTipoTransporte
        Me._Nome_TipoTransporte = NomeTipoTransporte
    End Sub
#End Region
End Class
End Namespace
