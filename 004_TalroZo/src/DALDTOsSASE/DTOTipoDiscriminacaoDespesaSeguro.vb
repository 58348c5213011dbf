' Represents one TipoDiscriminacaoDespesa with its key, an integer Cod_ME and a name, each set by
' the constructor.
Namespace DALDTOsSASE
Public Class DTOTipoDiscriminacaoDespesaSeguro
#Region "Vars"
    Private _PK_TipoDiscriminacaoDespesa As Integer
    ''' <summary>
    ''' Separate from the key: as far as this class goes, PK_TipoDiscriminacaoDespesa and Cod_ME are
    ''' two unrelated integers.
    ''' </summary>
    Private _Cod_ME As Integer
    Private _Nome_Despesa As String
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoDiscriminacaoDespesa() As Integer
        Get
            Return _PK_TipoDiscriminacaoDespesa
        End Get
        Set(ByVal value As Integer)
            _PK_TipoDiscriminacaoDespesa = value
        End Set
    End Property
    Public Property Cod_ME() As Integer
        Get
            Return _Cod_ME
        End Get
        Set(ByVal value As Integer)
            _Cod_ME = value
        End Set
    End Property
    Public Property Nome_Despesa() As String
        Get
            Return _Nome_Despesa
        End Get
        Set(ByVal value As String)
            _Nome_Despesa = value
        End Set
    End Property
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Order is key, code, name; both leading arguments are Integer, so swapping them compiles.
    ''' </summary>
    Public Sub New(ByVal PKTipoDiscriminacaoDespesa As Integer, ByVal CodME As Integer, ByVal NomeDespesa As String)
        Me._PK_TipoDiscriminacaoDespesa = PKTipoDiscriminacaoDespesa
        Me._Cod_ME = CodME
        Me._Nome_Despesa = NomeDespesa
    End Sub
#End Region
End Class
End Namespace
