' Represents one TipoPrato with its key, an integer Tipo_Prato and a name, all set by the
' constructor; DTOTipoEmentaTipoPrato carries the same Tipo_Prato and Nome_TipoPrato values next
' to its FK_TipoPrato.
Namespace DALDTOsSASE
Public Class DTOTipoPrato
#Region "Vars"
    Private _PK_TipoPrato As Integer
    ''' <summary>
    ''' A second integer beside the key; nothing here ties it to PK_TipoPrato or stops two rows from
    ''' sharing it.
    ''' </summary>
    Private _Tipo_Prato As Integer
    Private _Nome_TipoPrato As String
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoPrato() As Integer
        Get
            Return _PK_TipoPrato
        End Get
        Set(ByVal value As Integer)
            _PK_TipoPrato = value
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
    Public Sub New(ByVal PKTipoPrato As Integer, ByVal TipoPrato As Integer, ByVal NomeTipoPrato As String)
        Me._PK_TipoPrato = PKTipoPrato
        Me._Tipo_Prato = TipoPrato
        Me._Nome_TipoPrato = NomeTipoPrato
    End Sub
#End Region
End Class
End Namespace
