' Represents one requisitante record with a key, a linked utilizador key, a type string, a name,
' an active flag and an internal code. All six are set through the single constructor and can then
' be read or replaced through properties that store values unchanged.
Namespace DALDTOsSASE
Public Class DTORequisitante

#Region "Propriedades"
    Private _PK_Requisitante As Integer
    Private _FK_Utilizador As Integer
    Private _TipoRequisitante As String
    Private _Nome As String
    Private _Ativo As Boolean
    ''' <summary>
    ''' _CodigoInterno is a public auto-property despite its underscore and its place among the
    ''' private fields. Callers reach it as obj._CodigoInterno.
    ''' </summary>
    Public Property _CodigoInterno As String
#End Region

#Region "métodos Getters and Setters"
    Public Property PK_Requisitante() As Integer
        Get
            Return _PK_Requisitante
        End Get
        Set(ByVal value As Integer)
            _PK_Requisitante = value
        End Set
    End Property
    Public Property FK_Utilizador() As Integer
        Get
            Return _FK_Utilizador
        End Get
        Set(ByVal value As Integer)
            _FK_Utilizador = value
        End Set
    End Property
    Public Property TipoRequisitante() As String
        Get
            Return _TipoRequisitante
        End Get
        Set(ByVal value As String)
            _TipoRequisitante = value
        End Set
    End Property
    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property
    Public Property Ativo() As Boolean
        Get
            Return _Ativo
        End Get
        Set(ByVal value As Boolean)
            _Ativo = value
        End Set
    End Property
#End Region

#Region "Construtores"

    ''' <summary>
    ''' TipoRequisitante, NomeRequisitante and CodigoInterno are all String, so swapping them
    ''' compiles. The ativo flag is stored as given, so an inactive requisitante is still fully
    ''' constructed.
    ''' </summary>
    Public Sub New(ByVal IDRequistante As Integer, ByVal IDUtilizador As Integer, ByVal TipoRequisitante As String,
                   ByVal NomeRequisitante As String, ByVal ativo As Boolean, ByVal CodigoInterno As String)
        _PK_Requisitante = IDRequistante
        _FK_Utilizador = IDUtilizador
        _TipoRequisitante = TipoRequisitante
        _Nome = NomeRequisitante
        _Ativo = ativo
        _CodigoInterno = CodigoInterno
    End Sub

#End Region

End Class
End Namespace
