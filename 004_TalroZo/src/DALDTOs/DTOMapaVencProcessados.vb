' Holds one row of figures for a person and process as plain read-write properties. The class has
' only the default constructor, and no member depends on another. Nothing is computed: the two
' month values and the two total values are stored exactly as the caller sets them, so any
' relation between them is kept by whoever fills the object.
Namespace DALDTOs
Public Class DTOMapaVencProcessados
    ''' <summary>
    ''' Backing field for the _FKPessoal property. The public name keeps one leading underscore and
    ''' the field has two, a pattern repeated by the two total properties below.
    ''' </summary>
    Private __FKPessoal As Integer
    Private _Processo As Integer
    Private _Nome As String
    Private _Tipo As String
    Private _Observacoes As String
    Private _MesAnterior As Double
    Private _MesActual As Double
    Private _TipoProcessamento As String
    ''' <summary>
    ''' Accepts any Integer with no range check. An object whose members are never assigned keeps 0
    ''' here and in the Double fields, while the String fields stay Nothing.
    ''' </summary>
    Private _TipoLinha As  Integer

    Private __TotalVencimentoAtual As Double

    Private __TotalVencimentoAnterior As Double

    Public Property _FKPessoal As Integer
        Get
            Return __FKPessoal
        End Get
        Set(value As Integer)
            __FKPessoal = value
        End Set
    End Property

    Public Property Processo As Integer
        Get
            Return _Processo
        End Get
        Set(value As Integer)
            _Processo = value
        End Set
    End Property

    Public Property Nome As String
        Get
            Return _Nome
        End Get
        Set(value As String)
            _Nome = value
        End Set
    End Property

    Public Property Tipo As String
        Get
            Return _Tipo
        End Get
        Set(value As String)
            _Tipo = value
        End Set
    End Property

    Public Property Observacoes As String
        Get
            Return _Observacoes
        End Get
        Set(value As String)
            _Observacoes = value
        End Set
    End Property

    Public Property MesAnterior As Double
        Get
            Return _MesAnterior
        End Get
        Set(value As Double)
            _MesAnterior = value
        End Set
    End Property

    Public Property MesActual As Double
        Get
            Return _MesActual
        End Get
        Set(value As Double)
            _MesActual = value
        End Set
    End Property

    Public Property TipoProcessamento As String
        Get
            Return _TipoProcessamento
        End Get
        Set(value As String)
            _TipoProcessamento = value
        End Set
    End Property

    Public Property TipoLinha As Integer
        Get
            Return _TipoLinha
        End Get
        Set(value As Integer)
            _TipoLinha = value
        End Set
    End Property

    ''' <summary>
    ''' Not recomputed from MesActual or any other member, so callers must set it themselves or it
    ''' reads 0; the same holds for _TotalVencimentoAnterior below.
    ''' </summary>
    Public Property _TotalVencimentoAtual As Double
        Get
            Return __TotalVencimentoAtual
        End Get
        Set(value As Double)
            __TotalVencimentoAtual = value
        End Set
    End Property

    Public Property _TotalVencimentoAnterior As Double
        Get
            Return __TotalVencimentoAnterior
        End Get
        Set(value As Double)
            __TotalVencimentoAnterior = value
        End Set
    End Property
End Class
End Namespace
