' Describes one professional level: id, category, description, level text, a value, years of
' service, an hourly value, a flag named Nivel2014 and a type text. Each property reads and writes
' its field with no checks. The constructor sets every string to "", every number to 0 and the
' flag to False, so a new instance never yields Nothing.
Namespace DALDTOs
    Public Class DTONivelProfissional


        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        Public Property Categoria() As String
            Get
                Return _Categoria
            End Get
            Set(ByVal value As String)
                _Categoria = value
            End Set
        End Property
        Private _Categoria As String

        Public Property Descricao() As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property
        Private _Descricao As String

        ''' <summary>
        ''' Level is text, not a number, so sorting by it is alphabetical, for example "10" sorts
        ''' before "2".
        ''' </summary>
        Public Property Nivel() As String
            Get
                Return _Nivel
            End Get
            Set(ByVal value As String)
                _Nivel = value
            End Set
        End Property
        Private _Nivel As String

        ''' <summary>
        ''' Valor and ValorHora are separate Doubles; nothing here derives one from the other or
        ''' from TempoServico.
        ''' </summary>
        Public Property Valor() As Double
            Get
                Return _Valor
            End Get
            Set(ByVal value As Double)
                _Valor = value
            End Set
        End Property
        Private _Valor As Double

        ''' <summary>
        ''' Service time as an Integer count; its unit is not fixed here.
        ''' </summary>
        Public Property TempoServico() As Integer
            Get
                Return _TempoServico
            End Get
            Set(ByVal value As Integer)
                _TempoServico = value
            End Set
        End Property
        Private _TempoServico As Integer

        Public Property ValorHora() As Double
            Get
                Return _ValorHora
            End Get
            Set(ByVal value As Double)
                _ValorHora = value
            End Set
        End Property
        Private _ValorHora As Double

        ''' <summary>
        ''' Boolean flag stored as given; nothing in this class changes behaviour on it.
        ''' </summary>
        Public Property Nivel2014() As Boolean
            Get
                Return _Nivel2014
            End Get
            Set(ByVal value As Boolean)
                _Nivel2014 = value
            End Set
        End Property
        Private _Nivel2014 As Boolean

        Public Property Tipo() As String
            Get
                Return _Tipo
            End Get
            Set(ByVal value As String)
                _Tipo = value
            End Set
        End Property
        Private _Tipo As String

        ''' <summary>
        ''' Full reset of every field so callers can tell an unloaded level by Id 0 and empty
        ''' strings.
        ''' </summary>
        Public Sub New()
            Id = 0
            Categoria = ""
            Descricao = ""
            Nivel = ""
            Valor = 0
            TempoServico = 0
            ValorHora = 0
            Nivel2014 = False
            Tipo = ""
        End Sub

    End Class
End Namespace
