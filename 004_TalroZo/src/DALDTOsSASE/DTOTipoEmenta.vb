' Represents one TipoEmenta: its key, name, active flag, an external-program reference and the
' list of TipoPrato entries it includes. The list holds DTOTipoEmentaTipoPrato rows, each pointing
' at one TipoPrato through FK_TipoPrato.
Namespace DALDTOsSASE
Public Class DTOTipoEmenta
#Region "Vars"
    Private _PK_TipoEmenta As Integer
    Private _Nome_Ementa As String
    Private _Ementa_Activa As Boolean
    ''' <summary>
    ''' Despite the FK prefix this is a String, the same as FK_ProgramaExterno in DTOTipoRefeicao.
    ''' </summary>
    Private _FK_ProgramaExterno As String
    ''' <summary>
    ''' Stores the caller's list reference, not a copy, so edits through either reference affect
    ''' both; Nothing is accepted.
    ''' </summary>
    Private _Tipo_Pratos As List(Of DTOTipoEmentaTipoPrato)
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoEmenta() As Integer
        Get
            Return _PK_TipoEmenta
        End Get
        Set(ByVal value As Integer)
            _PK_TipoEmenta = value
        End Set
    End Property
    Public Property Nome_Ementa() As String
        Get
            Return _Nome_Ementa
        End Get
        Set(ByVal value As String)
            _Nome_Ementa = value
        End Set
    End Property
    Public Property Ementa_Activa() As Boolean
        Get
            Return _Ementa_Activa
        End Get
        Set(ByVal value As Boolean)
            _Ementa_Activa = value
        End Set
    End Property
    Public Property FK_ProgramaExterno() As String
        Get
            Return _FK_ProgramaExterno
        End Get
        Set(ByVal value As String)
            _FK_ProgramaExterno = value
        End Set
    End Property
    Public Property Tipo_Pratos() As List(Of DTOTipoEmentaTipoPrato)
        Get
            Return _Tipo_Pratos
        End Get
        Set(ByVal value As List(Of DTOTipoEmentaTipoPrato))
            _Tipo_Pratos = value
        End Set
    End Property
#End Region

#Region "Construtor"
    ''' <summary>
    ''' The list is the last argument; every value is stored as given, with no check that the listed
    ''' TipoPrato entries are distinct.
    ''' </summary>
    Public Sub New(ByVal PKTipoEmenta As Integer, ByVal NomeEmenta As String, ByVal EmentaActiva As Boolean, ByVal FKProgramaExterno As String, ByVal TipoPratos As List(Of DTOTipoEmentaTipoPrato))
        Me._PK_TipoEmenta = PKTipoEmenta
        Me._Nome_Ementa = NomeEmenta
        Me._Ementa_Activa = EmentaActiva
        Me._FK_ProgramaExterno = FKProgramaExterno
        Me._Tipo_Pratos = TipoPratos
    End Sub
#End Region
End Class
End Namespace
