' Builds and caches a ConfigTurma for each class id by reading one raw extra-data string through a
' service and parsing its behaviour, summary and semester-evaluation sections. ConfigTurma keeps
' those sections and derives from them whether semesters apply and which periods are the main
' ones. After the first load of an id, the loader returns the same object with no further service
' calls.
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Shared

Namespace DataWareHouseV2

    Friend Class DadosExtraTurmasLoader
        Private ReadOnly _service As IDadosExtraTurmaService
        Private ReadOnly _app As AppItem
        ''' <summary>
        ''' Entries are never removed, so changes to the stored data after the first load are not
        ''' seen by this loader instance.
        ''' </summary>
        Private ReadOnly _cache As Dictionary(Of Integer, ConfigTurma)

        Public Sub New(app As AppItem)
            _cache = New Dictionary(Of Integer, ConfigTurma)()
            _app = app
            _service = DadosExtraTurmaFactory.GetService(app)
        End Sub

        Public Function GetConfigTurma(idTurma As Integer) As ConfigTurma
            Dim config As ConfigTurma = Nothing
            If _cache.TryGetValue(idTurma, config) Then
                Return config
            End If

            ' This flag comes from a separate helper, not from the raw data, and ConfigTurma
            ' combines it with the parsed section in UsaSemestres.
            Dim configuracaoUsaSemestres As Boolean = Semestres.MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestresByTurmaId(idTurma, _app)

            ' The raw string is fetched once and reused by the Exists check and the three Get
            ' calls, so every section comes from the same read.
            Dim rawDadosExtra As String = _service.GetDadosExtraRaw(idTurma)

            Dim hasSumario As Boolean = _service.Exists(rawDadosExtra, IDadosExtraTurmaService.Key.SUMARIOS)
            Dim comportamento As ConfigTurmaComportamento = _service.Get(Of ConfigTurmaComportamento)(rawDadosExtra)
            Dim sumario As ConfigTurmaSumario = _service.Get(Of ConfigTurmaSumario)(rawDadosExtra)
            Dim avaliacaoSemestres As ConfigTurmaAvaliacaoSemestres = _service.Get(Of ConfigTurmaAvaliacaoSemestres)(rawDadosExtra)

            config = New ConfigTurma(comportamento, sumario, hasSumario, avaliacaoSemestres, configuracaoUsaSemestres)

            _cache(idTurma) = config
            Return config
        End Function
    End Class

    Friend Class ConfigTurma
        Public ReadOnly Property Comportamento As ConfigTurmaComportamento
        Public ReadOnly Property Sumario As ConfigTurmaSumario
        Public ReadOnly Property AvaliacaoSemestres As ConfigTurmaAvaliacaoSemestres

        Private ReadOnly _configuracaoUsaSemestres As Boolean

        Public ReadOnly Property UsaSemestres As Boolean
            Get
                ' All three conditions must hold: the configuration flag, a parsed semester
                ' section, and a valid organization.
                Return _configuracaoUsaSemestres AndAlso AvaliacaoSemestres IsNot Nothing AndAlso AvaliacaoSemestres.IsOrganizacaoValida()
            End Get
        End Property

        Public ReadOnly Property MomentosPrincipais As List(Of OrganizacaoPeriodo)
            Get
                ' OrElse stops before Periodos is read when UsaSemestres is false, and
                ' UsaSemestres is false whenever AvaliacaoSemestres is Nothing.
                If Not UsaSemestres OrElse AvaliacaoSemestres.Periodos Is Nothing Then
                    Return New List(Of OrganizacaoPeriodo)()
                End If

                ' Periods main, intercalar and main give a new list with the two main ones.
                Return AvaliacaoSemestres.Periodos.FindAll(Function(p) Not p.Intercalar)
            End Get
        End Property

        Public ReadOnly Property HasSumario As Boolean

        Friend Sub New(
            valorComportamento As ConfigTurmaComportamento,
            valorSumario As ConfigTurmaSumario,
            valorHasSumario As Boolean,
            valorAvaliacaoSemestres As ConfigTurmaAvaliacaoSemestres,
            configuracaoUsaSemestres As Boolean
        )
            ' The properties are ReadOnly, so their backing fields are set directly.
            _Comportamento = valorComportamento
            _Sumario = valorSumario
            _HasSumario = valorHasSumario
            _AvaliacaoSemestres = valorAvaliacaoSemestres
            _configuracaoUsaSemestres = configuracaoUsaSemestres
        End Sub
    End Class

End Namespace
