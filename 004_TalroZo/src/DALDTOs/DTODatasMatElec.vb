' Holds one record of an evaluation period's dates for a curricular year, read and written as
' plain properties. Dates stay as strings with no parsing, so their format and order are not
' checked here.
Namespace DALDTOs
    Public Class DTODatasMatElec
        Private _PK_EpocaME As Integer
        Private _AnoCurricular As String
        Private _Inicio As String
        Private _Fim As String

        ''' <summary>
        ''' Inicio, Fim and FimAvaliacoes are independent strings; nothing enforces that they follow
        ''' one another in time.
        ''' </summary>
        Public Property FimAvaliacoes As String

        Public Property PK_EpocaME() As Integer
            Get
                Return _PK_EpocaME
            End Get
            Set(ByVal Value As Integer)
                _PK_EpocaME = Value
            End Set
        End Property

        Public Property AnoCurricular() As String
            Get
                Return _AnoCurricular
            End Get
            Set(ByVal Value As String)
                _AnoCurricular = Value
            End Set
        End Property

        Public Property Inicio() As String
            Get
                Return _Inicio
            End Get
            Set(ByVal Value As String)
                _Inicio = Value
            End Set
        End Property

        Public Property Fim() As String
            Get
                Return _Fim
            End Get
            Set(ByVal Value As String)
                _Fim = Value
            End Set
        End Property

        Public Property ComAverbamentoPorDefeito As Boolean

        ''' <summary>
        ''' Every field must be supplied, since this is the only constructor.
        ''' ComAverbamentoPorDefeito has no default and takes whatever Boolean the caller passes.
        ''' </summary>
        Public Sub New(ByVal PK_EpocaME As Integer, ByVal AnoCurricular As String, ByVal Inicio As String, ByVal Fim As String, ByVal fimAvaliacoes As String, comAverbamentoPorDefeito As Boolean)
            _PK_EpocaME = PK_EpocaME
            _AnoCurricular = AnoCurricular
            _Inicio = Inicio
            _Fim = Fim
            Me.FimAvaliacoes = fimAvaliacoes
            Me.ComAverbamentoPorDefeito = comAverbamentoPorDefeito
        End Sub

    End Class
End Namespace
