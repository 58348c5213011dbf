' Describes one change-log entry: the key of the source row, the value before the change, a text
' summary of the changes, when and by whom it was made, and an optional DataTable with the
' details. The constructor sets every value through the matching property, and the object does no
' further work.
Namespace DALDTOsSASE
Public Class DTOLog
#Region "Variable Declarations"
    Private __FKTabelaOrigem As Integer 'Coluna da left da coluna ID_SASE
    Private __ValorInicial As String
    Private __Alteracoes As String
    ''' <summary>
    ''' Set only from the constructor argument or the setter, never from the clock inside this
    ''' class.
    ''' </summary>
    Private __CreatedON As Date
    Private __CreatedBy As String

#End Region

    Public Property _FKTabelaOrigem() As Integer
        Get
            Return __FKTabelaOrigem
        End Get
        Set(ByVal value As Integer)
            __FKTabelaOrigem = value
        End Set
    End Property

    Public Property _ValorInicial() As String
        Get
            Return __ValorInicial
        End Get
        Set(ByVal value As String)
            __ValorInicial = value
        End Set
    End Property

    Public Property _Alteracoes() As String
        Get
            Return __Alteracoes
        End Get
        Set(ByVal value As String)
            __Alteracoes = value
        End Set
    End Property

    Public Property _CreatedON() As Date
        Get
            Return __CreatedON
        End Get
        Set(ByVal value As Date)
            __CreatedON = value
        End Set
    End Property

    Public Property _CreatedBy() As String
        Get
            Return __CreatedBy
        End Get
        Set(ByVal value As String)
            __CreatedBy = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is declared after this property. Visual Basic allows members in any order,
    ''' so this compiles.
    ''' </summary>
    Public Property _DetalhesEmDataTable() As System.Data.DataTable
        Get
            Return __DetalhesEmDataTable
        End Get
        Set(ByVal value As System.Data.DataTable)
            __DetalhesEmDataTable = value
        End Set
    End Property
    ''' <summary>
    ''' The unqualified DataTable type resolves only through a project-level import of System.Data,
    ''' because this file has no Imports.
    ''' </summary>
    Private __DetalhesEmDataTable As DataTable

    ''' <summary>
    ''' The DataTable is kept by reference, so later changes to the caller's table also show in this
    ''' entry.
    ''' </summary>
    Public Sub New(ByVal FKTabelaOrigem As Integer, ByVal ValorInicial As String, ByVal Alteracoes As String, ByVal CreatedON As Date, ByVal CreatedBy As String, ByVal DetalhesEmDataTable As DataTable)
        _FKTabelaOrigem = FKTabelaOrigem
        _ValorInicial = ValorInicial
        _Alteracoes = Alteracoes
        _CreatedON = CreatedON
        _CreatedBy = CreatedBy
        _DetalhesEmDataTable = DetalhesEmDataTable
    End Sub


End Class
End Namespace
