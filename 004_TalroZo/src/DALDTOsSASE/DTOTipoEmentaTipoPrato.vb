' Represents one link between a TipoEmenta and a TipoPrato: the link's own key, the TipoPrato key,
' and that TipoPrato's number and name copied alongside, matching the fields of DTOTipoPrato.
Namespace DALDTOsSASE
Public Class DTOTipoEmentaTipoPrato
#Region "Vars"
    Private _PK_TipoEmentaTipoPrato As Integer
    Private _FK_TipoPrato As Integer
    ''' <summary>
    ''' Tipo_Prato and Nome_TipoPrato repeat values from the TipoPrato named by FK_TipoPrato; they
    ''' are not refreshed here if that TipoPrato changes.
    ''' </summary>
    Private _Tipo_Prato As Integer
    Private _Nome_TipoPrato As String
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoEmentaTipoPrato() As Integer
        Get
            Return _PK_TipoEmentaTipoPrato
        End Get
        Set(ByVal value As Integer)
            _PK_TipoEmentaTipoPrato = value
        End Set
    End Property
    Public Property FK_TipoPrato() As Integer
        Get
            Return _FK_TipoPrato
        End Get
        Set(ByVal value As Integer)
            _FK_TipoPrato = value
        End Set
    End Property
    Public Property Tipo_Prato() As Integer
        Get
            Return _Tipo_Prato
        End Get
        Set(ByVal value As Integer)
            _Tipo_Prato = value
        End Set
    End Property
    Public Property Nome_TipoPrato() As String
        Get
            Return _Nome_TipoPrato
        End Get
        Set(ByVal value As String)
            _Nome_TipoPrato = value
        End Set
    End Property
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Order is link key, TipoPrato key, TipoPrato number, name; the first three are Integers, so a
    ''' swap among them compiles.
    ''' </summary>
    Public Sub New(ByVal PKTipoEmentaTipoPrato As Integer, ByVal FKTipoPrato As Integer, ByVal TipoPrato As Integer, ByVal NomeTipoPrato As String)
        Me._PK_TipoEmentaTipoPrato = PKTipoEmentaTipoPrato
        Me._FK_TipoPrato = FKTipoPrato
        Me._Tipo_Prato = TipoPrato
        Me._Nome_TipoPrato = NomeTipoPrato
    End Sub
#End Region
End Class
End Namespace
