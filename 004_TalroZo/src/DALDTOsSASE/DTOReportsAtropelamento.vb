' Bundles the data one report needs for a single IdSinistro: Boolean Inquerito and Requisicao
' flags, the Lesao, NomeEscola and Deslocava strings, and three DataTables. Each value sits in a
' private field behind a pass-through property, and a single nine-argument constructor fills all
' of them without checks.
Namespace DALDTOsSASE
Public Class DTOReportsAtropelamento



#Region "Properties"

    Private _IDSinistro As Integer
    Public Property IdSinistro() As Integer
        Get
            Return _IDSinistro
        End Get
        Set(ByVal value As Integer)
            _IDSinistro = value
        End Set
    End Property


    Private _Inquerito As Boolean
    Public Property Inquerito() As Boolean
        Get
            Return _Inquerito
        End Get
        Set(ByVal value As Boolean)
            _Inquerito = value
        End Set
    End Property


    Private _Lesao As String
    Public Property Lesao() As String
        Get
            Return _Lesao
        End Get
        Set(ByVal value As String)
            _Lesao = value
        End Set
    End Property


    ''' <summary>
    ''' Requisicao and DTReq are independent, as are Inquerito and DTInquerito. The class accepts
    ''' Requisicao = False with a filled DTReq, or True with Nothing, so report code should test the
    ''' table itself before reading rows.
    ''' </summary>
    Private _Requisicao As Boolean
    Public Property Requisicao() As Boolean
        Get
            Return _Requisicao
        End Get
        Set(ByVal value As Boolean)
            _Requisicao = value
        End Set
    End Property


    ''' <summary>
    ''' The DataTable properties hold references to the tables passed in, not copies. Rows added or
    ''' removed by whoever else holds the same table show up here, and the reverse is also true.
    ''' </summary>
    Private _DTAtropelamento As DataTable
    Public Property DTAtropelamento() As DataTable
        Get
            Return _DTAtropelamento
        End Get
        Set(ByVal value As DataTable)
            _DTAtropelamento = value
        End Set
    End Property


    Private _DTInquerito As DataTable
    Public Property DTInquerito() As DataTable
        Get
            Return _DTInquerito
        End Get
        Set(ByVal value As DataTable)
            _DTInquerito = value
        End Set
    End Property


    Private _NomeEscola As String
    Public Property NomeEscola() As String
        Get
            Return _NomeEscola
        End Get
        Set(ByVal value As String)
            _NomeEscola = value
        End Set
    End Property


    Private _Deslocava As String
    Public Property Deslocava() As String
        Get
            Return _Deslocava
        End Get
        Set(ByVal value As String)
            _Deslocava = value
        End Set
    End Property

    Private _DTReq As DataTable
    Public Property DTReq() As DataTable
        Get
            Return _DTReq
        End Get
        Set(ByVal value As DataTable)
            _DTReq = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' The parameter order mixes Booleans, Strings and DataTables exactly as the fields are
    ''' declared. Lesao, NomeEscola and Deslocava are all String, so swapping any two of them still
    ''' compiles.
    ''' </summary>
    Public Sub New(ByVal IDSinistro As Integer, ByVal Inquerito As Boolean, ByVal Lesao As String, ByVal Requisicao As Boolean, ByVal DTAtropelamento As DataTable, ByVal DTInquerito As DataTable, ByVal NomeEscola As String, ByVal Deslocava As String, ByVal DTReq As DataTable)
        _IDSinistro = IDSinistro
        _Inquerito = Inquerito
        _Lesao = Lesao
        _Requisicao = Requisicao
        _DTAtropelamento = DTAtropelamento
        _DTInquerito = DTInquerito
        _NomeEscola = NomeEscola
        _Deslocava = Deslocava
        _DTReq = DTReq
    End Sub
End Class
End Namespace
