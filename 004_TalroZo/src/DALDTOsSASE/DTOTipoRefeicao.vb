' Represents one TipoRefeicao with its key, name, active flag and an external-program reference,
' all set through the constructor and writable afterwards.
Namespace DALDTOsSASE
Public Class DTOTipoRefeicao
#Region "Vars"
    Private _PK_TipoRefeicao As Integer
    Private _Nome_TipoRefeicao As String
    ''' <summary>
    ''' The flag is only stored; nothing in this class hides or rejects an inactive type.
    ''' </summary>
    Private _Refeicao_Activa As Boolean
    ''' <summary>
    ''' A String, like FK_ProgramaExterno in DTOTipoEmenta; the class keeps it as passed, including
    ''' Nothing.
    ''' </summary>
    Private _FK_ProgramaExterno As String
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoRefeicao() As Integer
        Get
            Return _PK_TipoRefeicao
        End Get
        Set(ByVal value As Integer)
            _PK_TipoRefeicao = value
        End Set
    End Property
    Public Property Nome_TipoRefeicao() As String
        Get
            Return _Nome_TipoRefeicao
        End Get
        Set(ByVal value As String)
            _Nome_TipoRefeicao = value
        End Set
    End Property
    Public Property Refeicao_Activa() As Boolean
        Get
            Return _Refeicao_Activa
        End Get
        Set(ByVal value As Boolean)
            _Refeicao_Activa = value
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
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Order is key, name, active flag, external reference; the name and the reference are both
    ''' Strings, so passing them swapped compiles.
    ''' </summary>
    Public Sub New(ByVal PKTipoRefeicao As Integer, ByVal NomeTipoRefeicao As String, ByVal RefeicaoActiva As Boolean, ByVal FKProgramaExterno As String)
        Me._PK_TipoRefeicao = PKTipoRefeicao
        Me._Nome_TipoRefeicao = NomeTipoRefeicao
        Me._Refeicao_Activa = RefeicaoActiva
        Me._FK_ProgramaExterno = FKProgramaExterno
    End Sub
#End Region
End Class
End Namespace
