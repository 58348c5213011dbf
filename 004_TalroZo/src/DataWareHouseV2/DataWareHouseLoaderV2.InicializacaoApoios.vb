' Builds parts of the warehouse for one academic year: grade-class lists, the support-lessons
' section and the period calendar. Grade classes come either from a fixed basic set or from the
' configured intervals of the secondary charts, and the dictionary form maps each class name to
' its range. The support section is filled by InitializeApoiosWareHouse, which collects lessons
' and support records and then hands the same result to InitializeApoiosWareHouseProfissional to
' append its own records before the result is stored in WH.Apoios. GetAcademicYear starts from the
' year's three period dates and replaces or adds periods from the year's organisations when the
' school uses semesters.
Imports ICSharpCode.SharpZipLib.GZip
Imports InovarDal
Imports BriteRix
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.E360WsProxy
Imports MilaLia.Reporting
Imports MilaLia.Utilizadores.Modules.Academica
Imports MilaLia.Utilizadores.Modules.Academica.Estatistica
Imports MilaLia.Utilizadores.Modules.Academica.Estatistica.ReportDanas
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports Newtonsoft.Json

Namespace DataWareHouseV2
Partial Public Class DataWareHouseLoaderV2

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths

#Region "  InitializeWareHouse "


#End Region

#Region "  InitializeCorrespondenciaNotas  "

    ''' <summary>
    ''' retorna: {"Mau":["0","9"],...}
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCorrespondenciaNotasAsDictionaryGama(ByVal basico As Boolean,
                                                                   ByVal app As AppItem) As Dictionary(Of String, List(Of String))
        ' Classes come from the configuration for the given app, or from the basic set when basico
        ' is True.
        Dim listaNotas = GetCorrespondenciaNotas(basico, app)
        ' Sorting by Ordem first means that when two classes share a name, First in each group is
        ' the one with the lowest Ordem. For example, with "Mau" at Ordem 1 and again at Ordem 3,
        ' the range from Ordem 1 is kept.
        Dim notasSortInOrder = listaNotas.OrderBy(Function(x) x.Ordem)

        ' Grouping by Nome collapses duplicate names so ToDictionary cannot fail on a repeated
        ' key.
        Dim result = notasSortInOrder.GroupBy(Function(x) x.Nome).
                ToDictionary(Function(x) x.Key, Function(y) y.First.Gama)
        Return result
    End Function
    Public Shared Function GetCorrespondenciaNotasAsDictionaryGama(ByVal basico As Boolean) As Dictionary(Of String, List(Of String))
        ' This defaults to GalmelioGestao configuration.
        Return GetCorrespondenciaNotasAsDictionaryGama(basico, AppItem.GalmelioGestao)
    End Function


#Region "Novo Esquema de notas"

    Public Shared Function GetCorrespondenciaNotas(ByVal basico As Boolean) As List(Of ClassesNotas)
        ' This defaults to GalmelioGestao configuration.
        Return GetCorrespondenciaNotas(basico, AppItem.GalmelioGestao)
    End Function
    ''' <summary>
    ''' For the non-basic case, one class is built per configured interval, in the order the
    ''' configuration returns them. For the basic case, the predefined list is returned and app is
    ''' not used.
    ''' </summary>
    Public Shared Function GetCorrespondenciaNotas(ByVal basico As Boolean,
                                                   ByVal app As AppItem) As List(Of ClassesNotas)

        Dim r As New List(Of ClassesNotas)()

        If Not basico Then


            ' The secondary-chart intervals are read for the app given, so different apps can
            ' produce different class sets.
            Dim _cfg = IntervalosNotasEstatisticaService.GetConfigGraficosSecundario(app)

            Dim _us As New UtilService()

            ' Ordem is numbered from 1 and rises by one per interval, so it follows the
            ' configuration's sequence rather than the interval values.
            Dim _ordem = 1

            For Each _item As DTOConfiguracaoGraficos In _cfg
                ' The display name joins the two bounds, e.g. Inicio 10 and Fim 13 give "10 - 13".
                Dim _name As String = String.Join(" - ", _item.Inicio, _item.Fim)
                ' The boolean is True only when the interval starts above 9, so an interval from
                ' 10 gives True and one from 9 gives False. The success type is converted from the
                ' configuration's own value.
                r.Add(New ClassesNotas(_name, _ordem, _item.Inicio > 9,
                                       _us.ForXtoY_String(_item.Inicio, _item.Fim),
                                       ClassesNotas.TipoSucessoFrom(_item.TipoSucesso)))
                _ordem = _ordem + 1
            Next
        Else
            ' The basic set is appended to a new list, so callers get their own list object.
            r.AddRange(ClassesNotas.GetNotasBasico())
        End If


        Return r
    End Function

#End Region


#End Region

#Region "  InitializeApoios  "

    ''' <summary>
    ''' Fills WH.Apoios for Year. Lesson totals are copied whether or not any support records exist,
    ''' and the professional pass always runs on the same result before it is stored.
    ''' </summary>
    Private Sub InitializeApoiosWareHouse()
        Dim result As New DW.ApoiosWareHouse()

        Dim _aulas = New List(Of DW.WareHouse.AulasApoio)
        ' Each row of lessons given is copied field by field, with Fk_Professor becoming
        ' IDProfessor.
        For Each item In LoaderHelpers.GetAulasDadasApoios(Year)
            _aulas.Add(New DW.WareHouse.AulasApoio() With {
                                              .Total = item.Total,
                                              .Disciplina = item.Disciplina,
                                              .Grupo = item.Grupo,
                                              .IDProfessor = item.Fk_Professor
                                              })
        Next


        Dim apoios As List(Of LoaderHelperDataStructs.Apoio) = Me.DaApoio()

        ' When there are no support records, Apoios is left as the constructor set it. The
        ' professional pass then treats a Nothing list as empty.
        If (apoios IsNot Nothing AndAlso apoios.Any()) Then

            Dim _relatoriosList = Me.DaRelatoriosApoio()


            Dim ListaApoio As New List(Of DW.ApoiosWareHouse.Apoio)
            ' Subject keys are reduced to distinct values so the name lookup lists each key once.
            Dim listaDeID As IEnumerable(Of Integer) = apoios.Distinct(Function(x) x.PK_Disciplina)

            Dim _dictDisciplinas As New Dictionary(Of Int32, String)
            ' buscar o nome extenso  na base de dados de uma vez
            If listaDeID.Any() Then


                ' A single query fetches the long names of all needed subjects and turns the rows
                ' into a key-to-name dictionary, avoiding one query per record.
                _dictDisciplinas = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso).
                        From(DALENSINOBASICO.Disciplina.Schema).
                        Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(listaDeID).
                        ExecuteDataSet().Tables(0).ToDictionary(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                                                DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
            End If

            For Each apoio As LoaderHelperDataStructs.Apoio In apoios

                ' Records whose subject was not returned by the query are skipped, so the indexer
                ' below never sees a missing key.
                If Not _dictDisciplinas.ContainsKey(apoio.PK_Disciplina) Then
                    Continue For
                End If

                ' The professor's name is resolved through _mapper for every record, alongside the
                ' professor's key.
                Dim _apoio = New DW.ApoiosWareHouse.Apoio(
                                                        apoio.NumeroProcesso,
                                                        apoio.Grupo, Me._mapper.GetDadosProfessor(apoio.PK_ProfessorApoio).Nome,
                                                        apoio.PK_ProfessorApoio, _dictDisciplinas(apoio.PK_Disciplina), apoio.Total
                                                        )

                ' Reports are matched to each record by PK_Apoio, scanning the whole report list
                ' once per record.
                Dim listaDeRelatoriosDoApoio = _relatoriosList.Where(Function(x) x.PK_Apoio = apoio.PK_Apoio)
                For Each relatorio In listaDeRelatoriosDoApoio
                    _apoio.ListaDeRelatorios.Add(New DW.ApoiosWareHouse.RelatorioApoio(relatorio.Data, relatorio.Relatorio))
                Next
                ListaApoio.Add(_apoio)
            Next

            ' Only the records that survived the subject check end up in Apoios.
            result.Apoios = ListaApoio

        End If
        result.AulasDadasPorApoio = _aulas

        ' This must run after Apoios is assigned above. The professional pass appends to that
        ' list, and assigning afterwards would discard its entries.
        InitializeApoiosWareHouseProfissional(result)

        Me.WH.Apoios = result
    End Sub

    ''' <summary>
    ''' Same steps as the basic pass, but for professional supports, and it appends into the given
    ''' result instead of replacing its list.
    ''' </summary>
    Private Sub InitializeApoiosWareHouseProfissional(result As DW.ApoiosWareHouse)

        Dim _aulas = New List(Of DW.WareHouse.AulasApoio)
        For Each item In LoaderHelpers.GetAulasDadasApoiosPro(Year)
            _aulas.Add(New DW.WareHouse.AulasApoio() With {
                                              .Total = item.Total,
                                              .Disciplina = item.Disciplina,
                                              .Grupo = item.Grupo,
                                              .IDProfessor = item.Fk_Professor
                                              })
        Next

        ' The professional lesson totals are stored before the early return, so they are kept even
        ' when there are no professional support records.
        result.AulasDadasPorApoioProfisional = _aulas


        Dim apoios As List(Of LoaderHelperDataStructs.Apoio) = Me.DaApoioProfissional()

        If (apoios Is Nothing OrElse Not apoios.Any()) Then

            Return
        End If

        ' This list starts empty and is not filled, so professional records are added without
        ' reports.
        Dim _relatoriosList = New List(Of LoaderHelperDataStructs.RelatorioApoio)

        Dim ListaApoio As New List(Of DW.ApoiosWareHouse.Apoio)
        ' Distinct subject keys again feed one lookup query.
        Dim listaDeID As IEnumerable(Of Integer) = apoios.Distinct(Function(x) x.PK_Disciplina)

        Dim _dictDisciplinas As New Dictionary(Of Int32, String)
        ' buscar o nome extenso  na base de dados de uma vez
        If listaDeID.Any() Then


            _dictDisciplinas = DALENSINOBASICO.DB.Select(DAL.Disciplina.Columns.Pk_Disciplina, DAL.Disciplina.Columns.NomeExtenso).
                    From(DAL.Disciplina.Schema).
                    Where(DAL.Disciplina.Columns.Pk_Disciplina).In(listaDeID).
                    ExecuteDataSet().Tables(0).ToDictionary(DAL.Disciplina.Columns.Pk_Disciplina,
                                                            DAL.Disciplina.Columns.NomeExtenso)
        End If

        For Each apoio As LoaderHelperDataStructs.Apoio In apoios

            ' Professional records with an unknown subject are dropped, as in the basic pass.
            If Not _dictDisciplinas.ContainsKey(apoio.PK_Disciplina) Then
                Continue For
            End If

            Dim _apoio = New DW.ApoiosWareHouse.Apoio(
                                                    apoio.NumeroProcesso,
                                                    apoio.Grupo, Me._mapper.GetDadosProfessor(apoio.PK_ProfessorApoio).Nome,
                                                    apoio.PK_ProfessorApoio, _dictDisciplinas(apoio.PK_Disciplina), apoio.Total
                                                    )

            Dim listaDeRelatoriosDoApoio = _relatoriosList.Where(Function(x) x.PK_Apoio = apoio.PK_Apoio)
            For Each relatorio In listaDeRelatoriosDoApoio
                _apoio.ListaDeRelatorios.Add(New DW.ApoiosWareHouse.RelatorioApoio(relatorio.Data, relatorio.Relatorio))
            Next
            ListaApoio.Add(_apoio)
        Next

        ' precisamos substituir os apoios EFA que se encontravam no
        ' InitializeApoiosWareHouse() para aqui

        If (ListaApoio.Any) Then
            ' Apoios can be Nothing here when the basic pass found no records, so a list is
            ' created before appending.
            If (result.Apoios Is Nothing) Then result.Apoios = New List(Of DW.ApoiosWareHouse.Apoio)

            ' Professional entries go after the basic ones in the same list.
            result.Apoios.AddRange(ListaApoio)
        End If

    End Sub

#End Region

#Region "  InitializeAcademicYear  "

    ''' <summary>
    ''' Builds the period map for Year. Default trimester-style periods come from the year record
    ''' and may be overwritten by organisation data.
    ''' </summary>
    Public Function GetAcademicYear() As DW.Entities.AcademicYear

        ' The year record is looked up by its Ano column matching Year.
        Dim AnoLect As DALIDENT.AnoLectivo = New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano,
                                                                           Year)
        ' An out-of-period entry is always added, so actions outside any period still appear in
        ' the warehouse.
        Dim Periods As New Dictionary(Of DW.PeriodsOrgEnum, DW.Entities.AcademicYear.PeriodDate)

        'ADiciona accoes fora de periodo para constar sempre essas acoes no WareHouse. Por exemploo MB1d
        Periods(DW.PeriodsOrgEnum.ForaDePeriodo) = New DW.Entities.AcademicYear.PeriodDate(New DateTime(1900, 1, 1), New DateTime(1900, 1, 1))

        ' Each default period ends one day before the next one starts, so consecutive periods
        ' share no day. P3 instead ends at its own recorded end date.
        Periods(DW.PeriodsOrgEnum.P1) = New DW.Entities.AcademicYear.PeriodDate(AnoLect.P1DataInicio, AnoLect.P2DataInicio.AddDays(-1))
        Periods(DW.PeriodsOrgEnum.P2) = New DW.Entities.AcademicYear.PeriodDate(AnoLect.P2DataInicio, AnoLect.P3DataInicio.AddDays(-1))
        Periods(DW.PeriodsOrgEnum.P3) = New DW.Entities.AcademicYear.PeriodDate(AnoLect.P3DataInicio, AnoLect.P3DataFim)
        ' School settings are read from the record with key 1.
        Dim _escol = New DALIDENT.Escola(1)
        ' Organisation periods are used only when the school uses semesters and Year is at or
        ' after the first semester year. Otherwise the defaults stand.
        If (_escol.UsaSemestres AndAlso Year >= _escol.AnoInicialSemestres) Then
            ' ir buscar as organizacoes do ano letivo
            Dim organizacoes = DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(Year)

            For Each item In organizacoes

                Dim periodos = DataAcessFactorys.OrganizacaoFactory.GetPeriodoByIdOrganizacao(item.Id)
                ' Intercalary periods are excluded and the rest are ordered by start date, so
                ' positions 0, 1, 2 and 3 are chronological.
                Dim listaPeriodov2 = periodos.FindAll(Function(x) x.Intercalar = False)
                Dim periodoOrdenados = listaPeriodov2.OrderBy(Function(x) x.Inicio)

                ' A full-year organisation replaces P1 to P3 with its first three periods.
                If (item.Tipo = GalmelioDal.IdentOrmModel.Organizacao.TipoOrganizacao.AnoCompleto) Then
                    Periods(DW.PeriodsOrgEnum.P1) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(0).Inicio, periodoOrdenados.ElementAtOrDefault(0).Fim)
                    Periods(DW.PeriodsOrgEnum.P2) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(1).Inicio, periodoOrdenados.ElementAtOrDefault(1).Fim)
                    Periods(DW.PeriodsOrgEnum.P3) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(2).Inicio, periodoOrdenados.ElementAtOrDefault(2).Fim)
                End If

                ' A semester organisation adds Semestre1 and Semestre2 from its first two periods.
                If (item.Tipo = GalmelioDal.IdentOrmModel.Organizacao.TipoOrganizacao.Semestre_1) Then
                    Periods(DW.PeriodsOrgEnum.Semestre1) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(0).Inicio, periodoOrdenados.ElementAtOrDefault(0).Fim)
                    Periods(DW.PeriodsOrgEnum.Semestre2) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(1).Inicio, periodoOrdenados.ElementAtOrDefault(1).Fim)
                End If
                ' This organisation type fills Trimestre1 to Trimestre4 from its first four
                ' periods in date order.
                If (item.Tipo = GalmelioDal.IdentOrmModel.Organizacao.TipoOrganizacao.Trimestre_1_2) Then
                    Periods(DW.PeriodsOrgEnum.Trimestre1) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(0).Inicio, periodoOrdenados.ElementAtOrDefault(0).Fim)
                    Periods(DW.PeriodsOrgEnum.Trimestre2) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(1).Inicio, periodoOrdenados.ElementAtOrDefault(1).Fim)

                    Periods(DW.PeriodsOrgEnum.Trimestre3) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(2).Inicio, periodoOrdenados.ElementAtOrDefault(2).Fim)
                    Periods(DW.PeriodsOrgEnum.Trimestre4) = New DW.Entities.AcademicYear.PeriodDate(periodoOrdenados.ElementAtOrDefault(3).Inicio, periodoOrdenados.ElementAtOrDefault(3).Fim)
                End If
            Next
        End If

        ' The year and the collected periods form the returned entity, and nothing is stored on
        ' the loader.
        Dim result = New DW.Entities.AcademicYear(Me.Year, Periods)

        Return result
    End Function

#End Region

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths

End Class
End Namespace
