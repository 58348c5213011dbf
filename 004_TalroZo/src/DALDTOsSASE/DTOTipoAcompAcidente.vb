' Represents one accident follow-up type as a key, a description and an integer Cod_MISI, each set
' by the constructor.
Namespace DALDTOsSASE
Public Class DTOTipoAcompAcidente
#Region "Vars"
    Private _PK_TipoAcompanhamentoAcidente As Integer
    Private _Descricao_Acompanhamento As String
    ''' <summary>
    ''' Integer code kept beside the key; the two are separate values and nothing here maps one to
    ''' the other.
    ''' </summary>
    Private _Cod_MISI As Integer
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoAcompanhamentoAcidente() As Integer
        Get
            Return _PK_TipoAcompanhamentoAcidente
        End Get
        Set(ByVal value As Integer)
            _PK_TipoAcompanhamentoAcidente = value
        End Set
    End Property
    Public Property Descricao_Acompanhamento() As String
        Get
            Return _Descricao_Acompanhamento
        End Get
        Set(ByVal value As String)
            _Descricao_Acompanhamento = value
        End Set
    End Property
    Public Property Cod_MISI() As Integer
        Get
            Return _Cod_MISI
        End Get
        Set(ByVal value As Integer)
            _Cod_MISI = value
        End Set
    End Property
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Values are stored as given with no range checks, so a zero or negative key or code is
    ''' accepted.
    ''' </summary>
    Public Sub New(ByVal PKTipoAcompanhamentoAcidente As Integer, ByVal DescricaoAcompanhamento As String, ByVal CodMISI As Integer)
        Me._PK_TipoAcompanhamentoAcidente = PKTipoAcompanhamentoAcidente
        Me._Descricao_Acompanhamento = DescricaoAcompanhamento
        Me._Cod_MISI = CodMISI
    End Sub
#End Region
End Class
End Namespace
