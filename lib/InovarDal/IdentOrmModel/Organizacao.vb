Namespace IdentOrmModel

    ''' <summary>
    ''' How a school year is divided (terms, semesters, ...) for a school or a whole group, with its
    ''' periods (loaded apart, by OrganizacaoFactory).
    ''' </summary>
    Public Class Organizacao
        Inherits OrmBase

        Public Enum TipoOrganizacao
            SemOrganizacao = 0
            Trimestres = 1
            Trimestral = 1
            Semestres = 2
            Semestral = 2
            TwoSemestres = 3
            QuatroTrimestre = 4
            Quadrimestral = 5
            AnoCompleto = 6
            Semestre_1 = 7
            Trimestre_1_2 = 8
            Escola = 9
            Colegio = 10
        End Enum

        Public Property AnoLetivo As Integer
        ''' <summary>A TipoOrganizacao value.</summary>
        Public Property Tipo As Integer
        Public Property Designacao As String
        Public Property Disponivel As Boolean
        ''' <summary>Absences are counted against the lessons of each period, not of the whole year.</summary>
        Public Property TotalAulasFaltasPorPeriodo As Boolean

        ''' <summary>Not stored with the row: filled by the factory from OrganizacaoPeriodo.</summary>
        Public Periodos As List(Of OrganizacaoPeriodo)
    End Class

    ''' <summary>
    ''' One period of an Organizacao: its dates, the classic term (1 to 3) it stands for and, for an
    ''' intermediate (intercalar) moment, the period it belongs to.
    ''' </summary>
    Public Class OrganizacaoPeriodo
        Inherits OrmBase

        Public Enum Periodos
            Periodo1 = 1
            Periodo2 = 2
            Periodo3 = 3
            Periodo_Anual = 4
        End Enum

        Public Property IdOrganizacao As Integer
        Public Property Designacao As String
        Public Property DesignacaoCurta As String
        Public Property Inicio As Date
        Public Property Fim As Date
        ''' <summary>A Periodos value.</summary>
        Public Property PeriodoClassico As Integer
        Public Property Intercalar As Boolean
        Public Property IdOrganizacaoPeriodoBase As Integer
        Public Property Ativo As Boolean
        Public Property Base As Boolean

        ''' <summary>The end date is set (after 1 January 1900).</summary>
        Public ReadOnly Property TemDataFim As Boolean
            Get
                Return Fim > New Date(1900, 1, 1)
            End Get
        End Property

        ''' <summary>Shown with the period, not stored: the organisation's name and the number of intermediate moments.</summary>
        Public Organizacao As String
        Public NumIntercalares As Integer
        ''' <summary>Shown for an intermediate moment, not stored: its long and short names.</summary>
        Public DesignacaoExtensaIntercalar As String
        Public DesignacaoExtensaIntercalarCurta As String

        ''' <summary>The days without classes inside the period; stored in InterrupcoesDatas.</summary>
        Public Interrupcoes As New List(Of Date)

        ''' <summary>Interrupcoes as the column holds them: the days as yyyy-MM-dd, separated by commas.</summary>
        Public Property InterrupcoesDatas As String
            Get
                If Interrupcoes Is Nothing Then Return ""
                Return String.Join(",", Interrupcoes.Select(Function(d) d.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)))
            End Get
            Set(value As String)
                Interrupcoes = If(value, "").Split({","c}, StringSplitOptions.RemoveEmptyEntries) _
                    .Select(Function(s) Date.ParseExact(s.Trim(), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)).ToList()
            End Set
        End Property
    End Class

End Namespace
