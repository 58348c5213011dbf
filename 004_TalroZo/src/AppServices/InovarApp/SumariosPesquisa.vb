' Searches lesson, support and non-teaching-activity summaries and returns them as one paged list
' of SumarioPesquisaResult. GetSumarios picks a single branch from the request and calls one Get*
' method; each branch reads rows from its own service or database and maps them through a
' ConvertToApiModel overload or a local loop. Each branch then fills in the absence text,
' attachment flag and professor signatures. UpdateAssinaturas is the shared last step that
' resolves professor ids into names. Paging happens only at the end, over the full list the branch
' returned.
Imports InovarDal.DataAcessFactorys
Imports InovarDal
Imports TalroZo.AppServices.Models
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace AppServices.InovarApp
Public Class SumariosPesquisa

    ''' <summary>
    ''' Only one source is queried per call. A non-teaching activity id above zero wins over a
    ''' support group, and a support group wins over lessons. For example, IdProfActividadeNaoLetiva
    ''' = 5 with GrupoApoio "A" still takes the activities branch.
    ''' </summary>
    Public Shared Function GetSumarios(dados As SumarioPesquisaParametros) As PagedResult(Of List(Of SumarioPesquisaResult))

        Dim result = New List(Of SumarioPesquisaResult)

        Dim isAtividadesNaoLetivas As Boolean = dados.IdProfActividadeNaoLetiva > 0
        Dim isGrupoApoio As Boolean = Not String.IsNullOrEmpty(dados.GrupoApoio)
        Dim isAulas As Boolean = Not isAtividadesNaoLetivas AndAlso Not isGrupoApoio

        If isAtividadesNaoLetivas Then

            result = GetSumariosAtividadesNaoLetivas(dados.Inicio, dados.Fim, dados.AnoLetivo, dados.IdProfActividadeNaoLetiva)

        ElseIf isGrupoApoio Then

            ' Support summaries come from the professional service only when the request came from
            ' the professional app; every other origin uses the regular support service.
            If dados.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Profissional Then
                result = GetSumariosApoiosProfissional(dados.Inicio, dados.Fim, dados.AnoLetivo, dados.IdProf, dados.IdDisciplina, dados.GrupoApoio)
            Else
                result = GetSumariosApoioRegular(dados.Inicio, dados.Fim, dados.AnoLetivo, dados.IdProf, dados.IdDisciplina, dados.GrupoApoio)
            End If

        ElseIf isAulas Then

            ' The source app overrides the requested teaching mode. A Recorrente or EFA origin
            ' forces that mode even if ModalidadeEnsino says Regular. If the final mode matches
            ' none of the four cases, result stays the empty list created above.
            Dim modalidadeEnsino = dados.ModalidadeEnsino
            If dados.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Recorrente Then
                modalidadeEnsino = ModalidadeDeEnsino.Recorrente
            ElseIf dados.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.EFA Then
                modalidadeEnsino = ModalidadeDeEnsino.EFA
            End If

            If modalidadeEnsino = ModalidadeDeEnsino.Regular Then

                result = GetSumariosAulasRegular(dados.Inicio, dados.Fim, dados.IdsTurmasOfertasTurnos, dados.IdDisciplina, dados.IdProf, dados.AulaConjunta, dados.DisciplinaConjunta)

            ElseIf modalidadeEnsino = ModalidadeDeEnsino.Profissional Then

                result = GetSumariosAulasProfissional(dados.Inicio, dados.Fim, dados.IdsTurmasOfertasTurnos, dados.IdTurma, dados.IdDisciplina, dados.IdProf)

            ElseIf modalidadeEnsino = ModalidadeDeEnsino.Recorrente Then

                result = GetSumariosAulasRecorrente(dados.Inicio, dados.Fim, dados.IdsTurmasOfertasTurnos, dados.IdTurma, dados.IdDisciplina, dados.IdProf)

            ElseIf modalidadeEnsino = ModalidadeDeEnsino.EFA Then

                result = GetSumariosAulasEFA(dados.Inicio, dados.Fim, dados.IdTurma, dados.IdDisciplina, dados.IdProf)

            End If

        End If

        ' The total is counted before paging, so PagedResult reports the full number of matches,
        ' not the size of the returned page.
        Dim ct = result.Count

        ' Page 0 or less returns every row unpaged. Otherwise (Page - 1) times ItemsPerPage rows are
        ' skipped: page 2 at 20 per page returns rows 21 to 40.
        If dados.Page > 0 Then
            result = result.Skip((dados.Page - 1) * dados.ItemsPerPage).Take(dados.ItemsPerPage).ToList()
        End If

        Return New PagedResult(Of List(Of SumarioPesquisaResult))(result, ct)

    End Function

    ''' <summary>
    ''' Loads regular-mode lesson summaries, converts them, then marks each one with its absences
    ''' and whether it has attachments. A null or empty class/offer/shift list returns an empty list
    ''' without any service call.
    ''' </summary>
    Friend Shared Function GetSumariosAulasRegular(inicio As Date, fim As Date, idsTurmasOfertasTurnos As List(Of HorarioDocenteConjuntoTurmasAgrupadas), idDisciplina As Integer, idProf As Integer, isAulaConjunta As Boolean, isDisciplinaConjunta As Boolean) As List(Of SumarioPesquisaResult)
        If idsTurmasOfertasTurnos Is Nothing OrElse Not idsTurmasOfertasTurnos.Any() Then
            Return New List(Of SumarioPesquisaResult)
        Else
            ' The two id lists are projected separately from the same entries and keep their
            ' order, so position i in each belongs to the same grouped entry.
            Dim idsTurmas = idsTurmasOfertasTurnos.Select(Function(x) x.FK_Turma).ToList()
            Dim idsOfertasTurnos = idsTurmasOfertasTurnos.Select(Function(x) x.FK_OfertaTurno).ToList()
            Dim isAnual = False

            Dim service = New EnsinoBasico.ProfessorServiceNovoLayout()

            ' The isAnual flag is always False here, and the last argument is always 0.
            Dim sumarios = service.DaListaSumarios(inicio, fim, idsTurmas, idDisciplina, idProf, idsOfertasTurnos, isAulaConjunta, isAnual, isDisciplinaConjunta, 0)
            Dim result = ConvertToApiModel(sumarios, idsTurmasOfertasTurnos)

            ' Attachments are looked up in one batch. For joint lessons the lookup uses the
            ' distinct joint keys and leaves the id list empty; otherwise it uses the distinct
            ' summary ids and leaves the key list empty. Exactly one of the two lists is filled.
            If result.Any() Then
                'fazer merge dos sumarios conjuntos
                Dim keysAulasConjuntas = New List(Of String)
                Dim idsSumarios = New List(Of Integer)
                If isAulaConjunta Then
                    keysAulasConjuntas = (From x In result Where Not String.IsNullOrEmpty(x.KeyAulasConjuntas) Select x.KeyAulasConjuntas).Distinct().ToList()
                Else
                    'não tem aulas conjuntas
                    idsSumarios = Lists.Distinct(result, Function(x) x.Id).ToList()
                End If

                'usa as keys dos conjuntos quando aplicavel, senao usa as keys dos sumarios (unico sumario)
                Dim anexos As List(Of String) = EnsinoBasico.ImagensService.DaListaSumariosComAnexos(idsSumarios, keysAulasConjuntas)
                ' Absences are fetched with one FaltasService call per summary, so the cost grows
                ' with the number of summaries returned.
                For Each sumario In result
                    Dim faltas = New EnsinoBasico.FaltasService().GetFaltasDoSumario(sumario.Id, 0)

                    ' Each absence becomes "process (type)". Two absences give text such as "123
                    ' (FI); 456 (FJ)" once joined below. A summary with no absences keeps its
                    ' existing Faltas value.
                    Dim summaryFaltas = From x In faltas Select x.Processo & " (" & x.TipoFalta & ")"

                    If summaryFaltas.Any Then
                        sumario.Faltas = String.Join("; ", summaryFaltas)
                    End If

                    ' With joint lessons, every summary that shares a key gets TemAnexos = True
                    ' when any summary in that group has an attachment, because the match is on
                    ' the shared key.
                    If isAulaConjunta Then
                        'se tiver anexos num dos sumarios conjuntos é considerado que tem anexos (mesmo que em apenas um sumario tenha anexos no conjunto de anexos)
                        sumario.TemAnexos = anexos.Contains(sumario.KeyAulasConjuntas)
                    Else
                        ' The attachment list holds strings, so the integer id is converted before
                        ' the lookup.
                        sumario.TemAnexos = anexos.Contains(sumario.Id.ToString())
                    End If
                Next
            End If

            Return result
        End If
    End Function

    ''' <summary>
    ''' Professional-mode lesson search. The raw query method builds the rows, then each row gets
    ''' absence text from the per-summary student list and an attachment flag from one batched id
    ''' lookup.
    ''' </summary>
    Friend Shared Function GetSumariosAulasProfissional(inicio As Date, fim As Date, idsOfertasTurnos As List(Of HorarioDocenteConjuntoTurmasAgrupadas), idTurma As Integer, idDiscip As Integer, idProf As Integer) As List(Of SumarioPesquisaResult)

        ' Decides how modules are labelled. With natural ordering the module code is shown;
        ' otherwise the module's configured order number is shown.
        Dim configs = GalmelioApp.GalmelioAppHelper.GetConfigsProfissional(MilaLia.Core.Shared.BdItem.Profissional)
        Dim isOrdemNaturalModulos = configs.ConfigOrdemNAturalModulos

        Dim profissionalDao = New BriteRix.DAL.ProfessorWebServise()

        ' An empty result is returned as-is, so neither the attachment lookup nor the absence
        ' lookups run.
        Dim sumarios = MARTELOProfissionalEPRECISOMUDARISTO(inicio, fim, idDiscip, idTurma, idProf, isOrdemNaturalModulos, idsOfertasTurnos)
        If Not sumarios.Any() Then
            Return sumarios
        Else
            'nota: filtro por disciplina apoio?
            Dim idsSumarios = Lists.Distinct(sumarios, Function(x) x.Id).ToList()
            Dim anexos As List(Of Integer) = Profissional.SumariosService.GetListaSumariosComAnexos(idsSumarios)

            For Each sumario In sumarios

                ' Only students whose absence line id is non-zero count as having an absence
                ' record; all others are filtered out next.
                Dim sumariosAlunosComFaltas = profissionalDao.DaListaAlunosParaFaltasSumario(sumario.Id)
                Dim alunosSomenteComFaltas = sumariosAlunosComFaltas.Where(Function(x) x.PK_LinhaMatriculaFalta <> 0)
                Dim summaryFaltas = New List(Of String)

                For Each aluno In alunosSomenteComFaltas
                    Dim alunoLinhaFaltas As New List(Of String)

                    ' Each flag equal to 1 adds its code. A student with both the injustified and
                    ' material flags set gives "1234 (FI, FM)". A record with no flag set adds
                    ' nothing.
                    If aluno.Falta_Disciplinar = 1 Then alunoLinhaFaltas.Add("FD")
                    If aluno.Falta_Injustificada = 1 Then alunoLinhaFaltas.Add("FI")
                    If aluno.Falta_Justificada = 1 Then alunoLinhaFaltas.Add("FJ")
                    If aluno.Falta_Material = 1 Then alunoLinhaFaltas.Add("FM")
                    If aluno.Falta_Pontualidade = 1 Then alunoLinhaFaltas.Add("FP")

                    If alunoLinhaFaltas.Any() Then
                        summaryFaltas.Add(aluno.Numero_Processo & " (" & String.Join(", ", alunoLinhaFaltas) & ")")
                    End If
                Next

                If summaryFaltas.Any() Then
                    sumario.Faltas = String.Join("; ", summaryFaltas)
                End If
                ' The professional attachment service returns integer ids, so the id is compared
                ' directly.
                sumario.TemAnexos = anexos.Contains(sumario.Id)
            Next

            Return sumarios
        End If
    End Function

    ''' <summary>
    ''' Builds and runs the professional-mode summary query for one disciplina and turma within the
    ''' date range and the given offer/shift ids. Each row is mapped to a result with a
    ''' per-professor number, module label, per-module count and signatures. Rows come newest first,
    ''' by date and then by lesson slot.
    ''' </summary>
    Private Shared Function MARTELOProfissionalEPRECISOMUDARISTO(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal OrdemNaturalModulos As Boolean, ofertasTurnos As List(Of HorarioDocenteConjuntoTurmasAgrupadas)) As List(Of SumarioPesquisaResult)

        Dim lstSumarios As New List(Of SumarioPesquisaResult)

        Dim util = New GLOBAL_.UtilService()
        ' The list passed to this method gets 0 appended by GetSumariosComNumeracaoModulos further
        ' down, because that method adds to the same list instance.
        Dim listaIDOfertaTurno = ofertasTurnos.Select(Function(x) x.FK_OfertaTurno).ToList()

        ' The IN list always starts with -1, so an empty offer list still produces valid SQL,
        ' "(-1)". Offers 10 and 12 give "(-1, 10, 12)".
        Dim QueryListaIDOfertaTurno As String = "(-1"
        For i As Integer = 0 To listaIDOfertaTurno.Count - 1
            QueryListaIDOfertaTurno &= ", " & listaIDOfertaTurno(i)
        Next
        QueryListaIDOfertaTurno &= ")"

        Dim sqlProfessorSumarios As String = BriteRix.DAL.DB.Select(
            BriteRix.DAL.ProfessorSumario.Columns.Fk_OfertaTurno,
            BriteRix.DAL.ProfessorSumario.Columns.Fk_TempoLectivo,
            BriteRix.DAL.ProfessorSumario.Columns.Pk_ProfessorSumario,
            BriteRix.DAL.ProfessorSumario.Columns.DataSumario,
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo,
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio,
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo,
            BriteRix.DAL.ProfessorSumario.Columns.NumeroSumario,
            BriteRix.DAL.ProfessorSumario.Columns.DescricaoSumario,
            BriteRix.DAL.ProfessorSumario.Columns.DataGravacao,
            BriteRix.DAL.ModuloCurricular.Columns.Codigo,
            BriteRix.DAL.ModuloCurricular.Columns.Designacao & " As DescricaoModulo",
            BriteRix.DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo,
            BriteRix.DAL.ProfessorSumario.Columns.Fk_Professor,
            BriteRix.DAL.Tables.ProfessorSumario & "." & BriteRix.DAL.ProfessorSumario.Columns.HoraInicio & " AS InicioSumario ",
            BriteRix.DAL.Tables.ProfessorSumario & "." & BriteRix.DAL.ProfessorSumario.Columns.HoraFim & " AS FimSumario ",
            BriteRix.DAL.Tables.ProfessorSumario & "." & BriteRix.DAL.ProfessorSumario.Columns.SumarioAulasConjuntas & " AS SumarioAulasConjuntas ",
            BriteRix.DAL.DistribuicaoModulo.CargaHorariaTemposColumn.QualifiedName
            ).From(BriteRix.DAL.ProfessorSumario.Schema) _
            .InnerJoin(BriteRix.DAL.AnoLectivoTempoLectivoTurma.Pk_AnoLectivoTempoLectivoColumn, BriteRix.DAL.ProfessorSumario.Fk_TempoLectivoColumn) _
            .LeftOuterJoin(BriteRix.DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, BriteRix.DAL.ProfessorSumario.Fk_DistribuicaoModuloColumn) _
            .LeftOuterJoin(BriteRix.DAL.ModuloCurricular.Pk_ModuloCurricularColumn, BriteRix.DAL.DistribuicaoModulo.Fk_ModuloCurricularColumn) _
            .BuildSqlStatement()

        ' The WHERE clause is appended after the builder's SQL text, so that text has to end where
        ' a WHERE can follow. The date bounds and ids are sent as parameters.
        sqlProfessorSumarios &= "WHERE (" & BriteRix.DAL.ProfessorSumario.Columns.Fk_Disciplina & " = @IDDisciplina) AND (" &
            util.SQLIsBetweenParam(BriteRix.DAL.ProfessorSumario.Columns.DataSumario, "DataInicio", "DataFim") & ") AND (" &
            BriteRix.DAL.ProfessorSumario.Columns.Fk_OfertaTurno & " IN " &
            QueryListaIDOfertaTurno & ") AND (" &
            BriteRix.DAL.ProfessorSumario.Columns.Fk_Turma & " = @IDTurma) "
        ' The professor filter is added only for a non-zero id. The IDProfessor parameter is still
        ' always sent, and the query does not use it when the filter is absent.
        If Not IDProfessor = 0 Then sqlProfessorSumarios &= "AND (" & BriteRix.DAL.ProfessorSumario.Columns.Fk_Professor & " = @IDProfessor) "
        ' The descending order is what makes the numbering below count from the newest row down.
        sqlProfessorSumarios &= "ORDER BY " & BriteRix.DAL.ProfessorSumario.Columns.DataSumario & " DESC, " &
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo & " DESC"

        ' Both dates are truncated to midnight before being passed, so any time of day on inicio
        ' or fim is ignored.
        Dim dtProfessorSumarios = SQL.Q(
            SQL.GetConnectionString(MilaLia.Core.Shared.BdItem.Profissional),
            sqlProfessorSumarios,
            MilaLia.Core.SQL.Parameter(Of Integer)("IDDisciplina", IDDisciplina),
            New SqlClient.SqlParameter() {
                SQL.Parameter(Of Date)("DataInicio", DataInicio.Date),
                SQL.Parameter(Of Date)("DataFim", DataFim.Date),
                SQL.Parameter(Of Integer)("IDTurma", IDTurma),
                SQL.Parameter(Of Integer)("IDProfessor", IDProfessor)
            })

        If dtProfessorSumarios.Rows.Count = 0 Then
            Return lstSumarios
        End If


        Dim Rows As Integer = dtProfessorSumarios.Rows.Count
        Dim Idx As Integer = 0
        'se esta conta que é 0 em vez do numero do sumário então é a conta do sumário de 1ª ordem do conjunto do modulo
        Dim lstSumConta0 As Dictionary(Of Integer, Integer) = GetSumariosComNumeracaoModulos(IDDisciplina, IDTurma, listaIDOfertaTurno)

        ' Shift numbers are fetched once for the distinct offer ids in the result instead of once
        ' per row.
        Dim lstOfertasTurnos = dtProfessorSumarios.Distinct(BriteRix.DAL.ProfessorSumario.Columns.Fk_OfertaTurno)
        Dim hasIdOfertaTurno As Dictionary(Of Integer, BriteRix.DAL.OfertaTurno) = TalroZo.EnsinoBasico.UtilService.HashOfertaTurnoProfissional(lstOfertasTurnos)
        Dim SumHashIDDistribuicaoModuloOrdem As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        ' The module-order map is built only when modules are not shown in natural order;
        ' otherwise it stays empty and is not consulted.
        If Not OrdemNaturalModulos Then
            Dim lstModulos = dtProfessorSumarios.Distinct("Fk_DistribuicaoModulo")
            SumHashIDDistribuicaoModuloOrdem = GetHashOrdemDistribuicaoModulos(lstModulos)
        End If

        Dim idsProfessores = dtProfessorSumarios.Distinct(BriteRix.DAL.ProfessorSumario.Columns.Fk_Professor)
        Dim nomesProfessores = EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)

        For Each row As DataRow In dtProfessorSumarios.Rows

            Dim IDDistribuioModulo As Integer = row.Try("FK_DistribuicaoModulo", 0)
            Dim pp_PrintCodigoMatriz As String = ""

            ' Despite the variable name, this holds the module description column. It is passed in
            ' the constructor slot that ConvertToApiModel fills with DescricaoModulo.
            Dim Codigo As String = row.Try(Of String)("DescricaoModulo", "")
            Dim pp_PrintIDDistribuioModulo As String = ""
            ' The label is the module code in natural order, or else the Ordem value from the map
            ' converted to text. It stays empty when the row has no module or the module is
            ' missing from the map.
            If OrdemNaturalModulos Then
                pp_PrintIDDistribuioModulo = row.Try("Codigo")
            ElseIf SumHashIDDistribuicaoModuloOrdem.ContainsKey(IDDistribuioModulo) Then
                pp_PrintIDDistribuioModulo = SumHashIDDistribuicaoModuloOrdem.Item(IDDistribuioModulo)
            End If

            Dim InicioSumario As String = row.Try("InicioSumario")
            Dim FimSumario As String = row.Try("FimSumario")
            Dim SumarioAulasConjuntas As String = row.Try("SumarioAulasConjuntas")
            Dim DataSumario As Date = row.Try(Of Date)("DataSumario", Nothing)
            Dim dataGravacao As Date = row.Try(Of Date)("DataGravacao", Nothing)
            Dim DescricaoSumario As String = row.Try("DescricaoSumario")

            Dim NumeroTemposSumário As Integer = row.Try("CargaHorariaTempos", 0)

            Dim idSumario As Integer = row.Try("Pk_ProfessorSumario", 0)
            Dim fkTempolectivo As Integer = row.Try("Fk_TempoLectivo", 0)
            Dim fkOfertaTurno As Integer = row.Try("Fk_OfertaTurno", 0)


            'calcula numero de sumário para o professor
            Dim numeroSumario As Integer = 0
            ' When filtering by professor, rows are numbered from the total down. With 3 rows, the
            ' newest gets 3 and the oldest gets 1. Without the filter, the stored NumeroSumario
            ' column is used.
            If Not IDProfessor = 0 Then
                'se está a filtrar por professor entao calcula o numero de sumário para o professor
                numeroSumario = Rows - Idx
                Idx += 1
            Else
                'se não está a filtrar por professor entao mostra o numero de sumário associado ao registo na tabela (representa o numero de sumário para o professor da 1ª ordem)
                numeroSumario = row.Try("NumeroSumario", 0)
            End If


            ' Rows whose offer is missing from the shift map get shift number 0.
            Dim numTurno As Integer = If(hasIdOfertaTurno.ContainsKey(fkOfertaTurno), hasIdOfertaTurno(fkOfertaTurno).Numero, 0)
            Dim dadosedicao = SumarioPesquisaDadosParaEdicao.FromAulaProfissional(DataSumario, InicioSumario, FimSumario, IDTurma, IDDisciplina, fkOfertaTurno, numTurno, ofertasTurnos, fkTempolectivo)

            Dim s = New SumarioPesquisaResult(dadosedicao, Models.TipoSumario.Aula, idSumario, DescricaoSumario, numeroSumario, dataGravacao, "", pp_PrintIDDistribuioModulo, Codigo, NumeroTemposSumário, lstSumConta0.Try(idSumario, 0), "")
            s.KeyAulasConjuntas = SumarioAulasConjuntas
            ' Each professional row carries a single professor, so a one-item id list is passed.
            UpdateAssinaturas(s, {row.Try(Of Integer)("Fk_Professor", 0)}.ToList(), nomesProfessores)

            lstSumarios.Add(s)

        Next

        Return lstSumarios
    End Function

    ''' <summary>
    ''' Maps module-distribution ids to their Ordem column, querying in chunks of up to 2000 ids and
    ''' merging each chunk's map into one dictionary.
    ''' </summary>
    Private Shared Function GetHashOrdemDistribuicaoModulos(ByVal idsDistribuicaoModulo As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim util = New GLOBAL_.UtilService()
        Dim hashOrdem As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        For Each ids In util.GetSplittedList(idsDistribuicaoModulo, 2000)
            Dim tempHashOrdem As Dictionary(Of Integer, Integer) = BriteRix.DAL.DB.Select(
                    BriteRix.DAL.DistribuicaoModulo.Columns.Pk_DistribuicaoModulo,
                    BriteRix.DAL.DistribuicaoModulo.Columns.Ordem
                ).From(BriteRix.DAL.DistribuicaoModulo.Schema).Where(
                    BriteRix.DAL.DistribuicaoModulo.Columns.Pk_DistribuicaoModulo
                ).In(ids).ExecuteDataSet().Tables(0).ToDictionary(Of Integer, Integer)(
                    "Pk_DistribuicaoModulo",
                    "Ordem"
                )

            hashOrdem.Merge(tempHashOrdem, False)
        Next

        Return hashOrdem
    End Function

    ''' <summary>
    ''' Counts, per module distribution, how many summaries of this disciplina, turma and offer set
    ''' came before each one. This is oldest first by date and slot, across all dates and
    ''' professors. For example, summaries A (module 5), B (module 7), C (module 5) in that order
    ''' map to A→1, B→1, C→2.
    ''' </summary>
    Private Shared Function GetSumariosComNumeracaoModulos(ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal ListaIDOfertaTurno As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim SumIDSumConta As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        Dim LISTA_ID_OFERTA_TURNO As List(Of Integer) = New List(Of Integer)
        LISTA_ID_OFERTA_TURNO = ListaIDOfertaTurno
        ' Offer id 0 is always included, so summaries stored without an offer are counted too. The
        ' assignment above makes this list the caller's instance, so the caller's list changes as
        ' well.
        If Not LISTA_ID_OFERTA_TURNO.Contains(0) Then LISTA_ID_OFERTA_TURNO.Add(0)

        Dim queryD As String = BriteRix.DAL.DB.Select(
            BriteRix.DAL.ProfessorSumario.Columns.Pk_ProfessorSumario,
            BriteRix.DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo
            ).From(BriteRix.DAL.ProfessorSumario.Schema).InnerJoin(
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Pk_AnoLectivoTempoLectivoColumn,
            BriteRix.DAL.ProfessorSumario.Fk_TempoLectivoColumn
            ).BuildSqlStatement()

        queryD &= "WHERE (" & BriteRix.DAL.ProfessorSumario.Columns.Fk_Disciplina & " = @IDDisciplina) AND (" &
            BriteRix.DAL.ProfessorSumario.Columns.Fk_Turma & " = @IDTurma) AND (" &
            BriteRix.DAL.ProfessorSumario.Columns.Fk_OfertaTurno & " IN " &
            GLOBAL_.UtilService.BuildIN(LISTA_ID_OFERTA_TURNO, "") & ") "
        queryD &= "ORDER BY " & BriteRix.DAL.ProfessorSumario.Columns.DataSumario & ", " &
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo & " "

        ' This query runs on the SubSonic provider's default connection, not the professional
        ' connection used by the main query.
        Dim dtSumario As DataTable = SQL.Q(
            SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
            queryD,
            SQL.Parameter(Of Integer)("IDDisciplina", IDDisciplina),
            New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("IDTurma", IDTurma)})
        Dim SumIDModuloContador As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        For Each dr As DataRow In dtSumario.Rows
            ' Summaries without a module read as 0 and share one counter.
            Dim IDModulo As Integer = dr.Try("FK_DistribuicaoModulo", 0)
            If Not SumIDModuloContador.ContainsKey(IDModulo) Then SumIDModuloContador.Add(IDModulo, 0)
            SumIDModuloContador(IDModulo) += 1
            ' Add throws if the same summary id appears in two rows of the result.
            SumIDSumConta.Add(dr.Try("Pk_ProfessorSumario", 0), SumIDModuloContador(IDModulo))
        Next

        Return SumIDSumConta
    End Function

    ''' <summary>
    ''' The school year is accepted but not passed on; only the date range and activity assignment
    ''' id reach the service.
    ''' </summary>
    Friend Shared Function GetSumariosAtividadesNaoLetivas(inicio As Date, fim As Date, anoLetivo As Integer, idProfActividadeNaoLetiva As Integer) As List(Of SumarioPesquisaResult)
        Dim service = New EnsinoBasico.ProfessorService()
        Dim sumarios = service.DaSumariosActividadesNaoLectivas(inicio, fim, idProfActividadeNaoLetiva)
        Return ConvertToApiModel(sumarios)
    End Function

    Friend Shared Function GetSumariosApoiosProfissional(inicio As Date, fim As Date, anoLetivo As Integer, idProf As Integer, idDisciplina As Integer, grupo As String) As List(Of SumarioPesquisaResult)
        Dim service = New BriteRix.DAL.ApoiosService()
        ' The last argument, False, is specific to the professional support service; the regular
        ' variant below has no such argument.
        Dim sumarios = service.DaListaSumariosAulasApoioIndividuais(idProf, idDisciplina, grupo, inicio, fim, anoLetivo, False)
        Return ConvertToApiModel(sumarios)
    End Function

    Friend Shared Function GetSumariosApoioRegular(inicio As Date, fim As Date, anoLetivo As Integer, idProf As Integer, idDisciplina As Integer, grupo As String) As List(Of SumarioPesquisaResult)
        Dim service = New EnsinoBasico.ProfessorServiceNovoLayout()
        Dim sumarios = service.DaListaSumariosAulasApoioIndividuais(idProf, idDisciplina, grupo, inicio, fim, anoLetivo)
        Return ConvertToApiModel(sumarios)
    End Function


    ''' <summary>
    ''' Recorrente-mode lesson search. It follows the same steps as the professional version, except
    ''' that absences are read for the active period and there is no absence-line filter.
    ''' </summary>
    Friend Shared Function GetSumariosAulasRecorrente(inicio As Date, fim As Date, idsOfertasTurnos As List(Of HorarioDocenteConjuntoTurmasAgrupadas), idTurma As Integer, idDiscip As Integer, idProf As Integer) As List(Of SumarioPesquisaResult)
        Dim sumarios = MARTELORecorrenteEPRECISOMUDARISTO(inicio, fim, idDiscip, idTurma, idProf, idsOfertasTurnos)

        If Not sumarios.Any() Then
            Return sumarios
        Else
            'nota: filtro por disciplina apoio?
            Dim idsSumarios = Lists.Distinct(sumarios, Function(x) x.Id).ToList()
            Dim anexos As List(Of Integer) = RecorrenteAPIService.DaListaSumariosComAnexos(idsSumarios)

            Dim service = New RecorrenteService.Services.ProfessorService()
            ' The active period is read once and used for every summary's absence lookup.
            Dim periodo = GLOBAL_.Recorrente.RecorrenteAnoLetivoService.GetPeriodoAtivo()

            For Each sumario In sumarios

                Dim sumariosAlunosComFaltas = service.DaListaAlunosParaFaltasSumario(sumario.Id, periodo)
                Dim summaryFaltas = New List(Of String)

                For Each aluno In sumariosAlunosComFaltas
                    Dim alunoLinhaFaltas As New List(Of String)

                    ' Recorrente checks four flags and has no punctuality code. A student with
                    ' only the justified flag set gives "1234 (FJ)".
                    If aluno.Falta_Disciplinar = 1 Then alunoLinhaFaltas.Add("FD")
                    If aluno.Falta_Injustificada = 1 Then alunoLinhaFaltas.Add("FI")
                    If aluno.Falta_Justificada = 1 Then alunoLinhaFaltas.Add("FJ")
                    If aluno.Falta_Material = 1 Then alunoLinhaFaltas.Add("FM")

                    If alunoLinhaFaltas.Any() Then
                        summaryFaltas.Add(aluno.Numero_Processo & " (" & String.Join(", ", alunoLinhaFaltas) & ")")
                    End If
                Next

                If summaryFaltas.Any Then
                    sumario.Faltas = String.Join("; ", summaryFaltas)
                End If
                sumario.TemAnexos = anexos.Contains(sumario.Id)
            Next

            Return sumarios
        End If
    End Function

    ''' <summary>
    ''' Recorrente counterpart of the professional query. It selects no module columns, and the rest
    ''' of the mapping passes empty module fields and zero counts.
    ''' </summary>
    Private Shared Function MARTELORecorrenteEPRECISOMUDARISTO(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ofertasTurnos As List(Of HorarioDocenteConjuntoTurmasAgrupadas)) As List(Of SumarioPesquisaResult)
        Dim lstSumarios As New List(Of SumarioPesquisaResult)

        Dim listaIDOfertaTurno = ofertasTurnos.Select(Function(x) x.FK_OfertaTurno).ToList()
        Dim QueryListaIDOfertaTurno = TalroZo.GLOBAL_.UtilService.BuildIN(listaIDOfertaTurno, "")

        Dim sqlProfessorSumarios = InovarRecorrenteDAL.DAL.DB.Select(
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Pk_ProfessorSumario,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_OfertaTurno,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.DataSumario,
            InovarRecorrenteDAL.DAL.AnoLectivoTempoLectivo.Columns.Tempo,
            InovarRecorrenteDAL.DAL.AnoLectivoTempoLectivo.Columns.HoraInicio,
            InovarRecorrenteDAL.DAL.AnoLectivoTempoLectivo.Columns.HoraTermo,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.NumeroSumario,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.DescricaoSumario,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.DataGravacao,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_Professor,
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_TempoLectivo,
            InovarRecorrenteDAL.DAL.Tables.ProfessorSumario & "." & InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.HoraInicio & " AS InicioSumario ",
            InovarRecorrenteDAL.DAL.Tables.ProfessorSumario & "." & InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.HoraFim & " AS FimSumario ",
            InovarRecorrenteDAL.DAL.Tables.ProfessorSumario & "." & InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.SumarioAulasConjuntas & " AS SumarioAulasConjuntas "
            ).From(InovarRecorrenteDAL.DAL.ProfessorSumario.Schema).InnerJoin(
                InovarRecorrenteDAL.DAL.AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn,
                InovarRecorrenteDAL.DAL.ProfessorSumario.Fk_TempoLectivoColumn
                ).BuildSqlStatement()

        ' Dates are sent as dd-MM-yyyy text and converted with SQL Server style 105, which reads
        ' that same day-month-year layout. Any time of day is dropped by the format.
        sqlProfessorSumarios &= "WHERE (" & InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_Disciplina & " = @IDDisciplina) AND (" &
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME, @DataInicio, 105) AND CONVERT(DATETIME, @DataFim, 105)) AND (" &
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & QueryListaIDOfertaTurno & ") AND (" &
            InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_Turma & " = @IDTurma) "
        ' As in the professional query, the professor clause exists only for a non-zero id, while
        ' the parameter is always supplied.
        If Not IDProfessor = 0 Then sqlProfessorSumarios &= "AND (" & InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_Professor & " = @IDProfessor) "
        sqlProfessorSumarios &= "ORDER BY " & InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.DataSumario & " DESC, " & InovarRecorrenteDAL.DAL.AnoLectivoTempoLectivo.Columns.Tempo & " DESC"

        Dim dtProfessorSumarios = MilaLia.Core.SQL.Q(
            InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Recorrente,
            sqlProfessorSumarios,
            SQL.Parameter(Of Integer)("IDDisciplina", IDDisciplina),
            New SqlClient.SqlParameter() {
                SQL.Parameter(Of String)("DataInicio", DataInicio.ToString("dd-MM-yyyy")),
                SQL.Parameter(Of String)("DataFim", DataFim.ToString("dd-MM-yyyy")),
                SQL.Parameter(Of Integer)("IDTurma", IDTurma),
                SQL.Parameter(Of Integer)("IDProfessor", IDProfessor)
            })

        dtProfessorSumarios.UnNullify()

        'Outros
        Dim lstIDOfertaTurno = dtProfessorSumarios.Distinct(InovarRecorrenteDAL.DAL.ProfessorSumario.Columns.Fk_OfertaTurno)
        Dim hasIdOfertaTurno As Dictionary(Of Integer, BriteRix.DAL.OfertaTurno) = TalroZo.EnsinoBasico.UtilService.HashOfertaTurnoProfissional(lstIDOfertaTurno)
        Dim Rows As Integer = dtProfessorSumarios.Rows.Count
        Dim Idx As Integer = 0

        Dim idsProfessores = dtProfessorSumarios.Distinct(BriteRix.DAL.ProfessorSumario.Columns.Fk_Professor)
        Dim nomesProfessores = EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)

        For Each row As DataRow In dtProfessorSumarios.Rows
            Dim idSumario As Integer = row.Try("Pk_ProfessorSumario", 0)
            Dim fkOfertaTurno As Integer = row.Try("Fk_OfertaTurno", 0)

            Dim InicioSumario As String = row.Try("InicioSumario")
            Dim FimSumario As String = row.Try("FimSumario")
            Dim SumarioAulasConjuntas As String = row.Try("SumarioAulasConjuntas")

            Dim DataSumario As DateTime = row.Try(Of Date)("DataSumario", Nothing)
            Dim DataGravacao As DateTime = row.Try(Of Date)("DataGravacao", Nothing)
            Dim pp_Codigo As String = row.Try("DescricaoSumario")


            Dim FKTempolectivo As Integer = row.Try("Fk_TempoLectivo", 0)

            'calcula numero de sumário para o professor
            Dim numeroSumario As Integer = 0
            ' The numbering matches the professional version: it counts from the total down when
            ' filtering by professor, and otherwise uses the stored number.
            If Not IDProfessor = 0 Then
                'se está a filtrar por professor entao calcula o numero de sumário para o professor
                numeroSumario = Rows - Idx
                Idx += 1
            Else
                'se não está a filtrar por professor entao mostra o numero de sumário associado ao registo na tabela (representa o numero de sumário para o professor da 1ª ordem)
                numeroSumario = row.Try("NumeroSumario", 0)
            End If


            Dim numTurno = If(hasIdOfertaTurno.ContainsKey(fkOfertaTurno), hasIdOfertaTurno(fkOfertaTurno).Numero, 0)
            Dim dadosedicao = SumarioPesquisaDadosParaEdicao.FromAulaRecorrente(DataSumario, InicioSumario, FimSumario, IDTurma, IDDisciplina, fkOfertaTurno, numTurno, ofertasTurnos, FKTempolectivo)
            ' The description column is passed where other branches pass DescricaoSumario. The
            ' module code, description, lesson count and per-module count are left empty or zero.
            Dim sumario = New SumarioPesquisaResult(dadosedicao, Models.TipoSumario.Aula, idSumario, pp_Codigo, numeroSumario, DataGravacao, "", "", "", 0, 0, "")
            sumario.KeyAulasConjuntas = SumarioAulasConjuntas
            UpdateAssinaturas(sumario, {row.Try(Of Integer)("Fk_Professor", 0)}.ToList(), nomesProfessores)

            lstSumarios.Add(sumario)

        Next

        Return lstSumarios
    End Function

    ''' <summary>
    ''' EFA lesson search. It loads every summary of the disciplina and turma and resolves module
    ''' labels. Summaries are then numbered and their durations accumulated per module in time
    ''' order, and the result is returned newest first. Only the disciplina and turma are passed to
    ''' the loading service.
    ''' </summary>
    Friend Shared Function GetSumariosAulasEFA(inicio As Date, fim As Date, idTurma As Integer, idDisciplina As Integer, idProf As Integer) As List(Of SumarioPesquisaResult)

        'data set
        Dim sumarios = New List(Of SumarioPesquisaResult)
        Dim service = New EducacaoFormacaoAdultos.SumarioService()
        Dim configs = New EducacaoFormacaoAdultos.DiversosService().DaConfiguracoes()
        Dim result As List(Of DALDTOs.DTOSumario) = service.PreencheSumariosDisciplina(idDisciplina, idTurma)

        Dim hashModulos = New Dictionary(Of Integer, ModuloSimples)()

        ' Only positive module ids are looked up. Summaries without a module keep empty module
        ' fields.
        Dim idsModulos = (From x In result Where x.Fk_Modulo > 0 Select x.Fk_Modulo).Distinct().ToList()

        If idsModulos.Any Then

            Dim lstModulos = EFAFactory.GetModulosEscolaresTurma(idTurma)
            Dim lstModulosProf = EFAFactory.GetModulosProfissionaisTurma(idTurma)

            ' When an id appears in both the school and vocational module lists, the vocational
            ' entry wins because it is assigned second. Each tuple's Item1 is the module id.
            For Each idModulo In idsModulos

                Dim moduloEscola = lstModulos.FirstOrDefault(Function(x) x.Item1 = idModulo)
                Dim moduloProf = lstModulosProf.FirstOrDefault(Function(x) x.Item1 = idModulo)
                'o tuple é modulo id , modulo

                If moduloEscola IsNot Nothing Then
                    hashModulos.Item(idModulo) = New DALDTOs.ModuloSimples(moduloEscola.Item1, moduloEscola.Item2.Designacao, 0, moduloEscola.Item2.CodigoDesignativo)
                End If

                If moduloProf IsNot Nothing Then
                    hashModulos.Item(idModulo) = New DALDTOs.ModuloSimples(moduloProf.Item1, moduloProf.Item2.Ufcd,
                                                                           0, moduloProf.Item2.CodigoUFCD)
                End If
            Next

        End If

        Dim idsProfessores = (From x In result Select x.fkProfessor).Distinct()
        Dim nomesProfessores = EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)

        Dim ids As List(Of Integer) = (From x In result Select x.Pk_Sumario).Distinct().ToList()
        Dim anexos = EducacaoFormacaoAdultos.SumarioService.DaListaSumariosComAnexos(ids)

        ' Absences are loaded once for all ids, as a map from summary id to students. Summaries
        ' missing from the map keep no absence text.
        Dim AlunosComAusencias As Dictionary(Of Integer, List(Of EducacaoFormacaoAdultos.SumarioService.AlunoAusenciaSumario)) = EducacaoFormacaoAdultos.SumarioService.GetAlunosComAusenciasSumario(ids)

        ' Grouping by module restarts both the running number and the accumulated time for each
        ' module. Summaries without a module (Fk_Modulo 0) form their own group.
        Dim sumariosAgrupados = result.GroupBy(Function(l) l.Fk_Modulo)
        For Each sumariosDeum_ModuloEscolar In sumariosAgrupados
            Dim contaSumarios As Integer = sumariosDeum_ModuloEscolar.Count
            Dim acumulado = 1

            Dim tempoTotal As TimeSpan = New TimeSpan(0, 0, 0)

            'para conseguir imprimir a ufcd, temos de agrupar os sumarios por modulo escolar. 
            'Em cada modulo escolar pode existir sumarios de disciplinas diferentes e com sumario numerado associado a conta diferente , mas associado ala ufcd 
            For Each sCadufcd As DTOSumario In sumariosDeum_ModuloEscolar.OrderBy(Function(x) x.Data).ThenBy(Function(x) x.HoraInicio)

                Dim idSumario = sCadufcd.Pk_Sumario
                Dim horaInicio As String = sCadufcd.HoraInicio.ToShortTimeString()
                Dim horaFim As String = sCadufcd.HoraFim.ToShortTimeString()
                Dim data As Date = sCadufcd.Data
                Dim descricao As String = sCadufcd.Sumario
                Dim fkProfessor = sCadufcd.fkProfessor
                Dim numero = acumulado
                acumulado += 1
                Dim modulo = 0
                Dim DadosParaEdicao = SumarioPesquisaDadosParaEdicao.FromAulaEFA(data, horaInicio, horaFim, idTurma, idDisciplina)
                Dim descrModulo As String = ""
                Dim codigoModulo As String = ""

                'Pode ser modulo vocacional ouuu pode ser modulo escolar com suas ufcds. 
                'aqui se ja pertencer a um modulo escolar ja tem as ufcd associadas, entao nao entra no if
                If sCadufcd.Fk_Modulo > 0 AndAlso hashModulos.ContainsKey(sCadufcd.Fk_Modulo) Then
                    Dim moduloSimple As ModuloSimples = Nothing
                    moduloSimple = hashModulos(sCadufcd.Fk_Modulo)
                    descrModulo = moduloSimple.Descricao
                    codigoModulo = moduloSimple.Codigo
                End If

                Dim s = New SumarioPesquisaResult(DadosParaEdicao, Models.TipoSumario.Aula, idSumario, descricao, numero, data, "", codigoModulo, descrModulo, 0, 0, "")
                If AlunosComAusencias.ContainsKey(idSumario) Then
                    ' Each absent student appears as their number, with " (J)" when justified,
                    ' giving text such as "7 (J); 12".
                    s.Faltas = String.Join("; ", AlunosComAusencias(idSumario).Select(Function(x) x.Numero & If(x.Justificada, " (J)", "")))
                End If
                UpdateAssinaturas(s, {fkProfessor}.ToList(), nomesProfessores)
                s.TemAnexos = anexos.Contains(s.Id)
                ' tempoTotal is passed ByRef and grows with each summary in the group. Each
                ' summary shows its own duration plus the running total up to and including it.
                Dim duracao = GetDuracaoEAcumulado(sCadufcd.HoraInicio, sCadufcd.HoraFim, tempoTotal)
                ' The hh custom format shows only the hours component, so a single duration is
                ' shown modulo 24 hours.
                s.EfaDuracao = duracao.Item1.ToString("hh\:mm")
                ' Days are folded into hours so totals past a day are not cut. A running total of
                ' 1 day 1 hour 30 minutes prints as "25:30".
                s.EfaAcumulado = (duracao.Item2.Days * 24 + duracao.Item2.Hours).ToString("00") & ":" & duracao.Item2.Minutes.ToString("00")

                sumarios.Add(s)

            Next
        Next

        'data sorted
        Return (From x In sumarios Order By x.DadosParaEdicao.Data Descending, x.DadosParaEdicao.HoraInicio Descending).ToList()

    End Function

    ''' <summary>
    ''' Returns the lesson duration and the updated running total, and adds the duration to the
    ''' caller's total through ByRef.
    ''' </summary>
    Private Shared Function GetDuracaoEAcumulado(inicio As Date, fim As Date, ByRef horasAcumuladas As TimeSpan) As Tuple(Of TimeSpan, TimeSpan)
        Dim duracao = fim - inicio
        ' A negative hour part means the end time is earlier in the day than the start time, so 24
        ' hours are added. For a start of 23:30 and an end of 01:00 on the same date, the
        ' difference is -22:30, which becomes TimeSpan(2, -30, 0) = 1:30.
        If duracao.Hours < 0 Then
            Dim h = 24 + duracao.Hours
            duracao = New TimeSpan(h, duracao.Minutes, 0)
        End If

        horasAcumuladas += duracao

        Dim hora = horasAcumuladas.Hours
        Dim minutos = horasAcumuladas.Minutes

        ' Days are turned into hours so the rebuilt TimeSpan holds the same total. Seconds are
        ' dropped.
        hora += horasAcumuladas.Days * 24

        Dim duracaoAcumulado = New TimeSpan(hora, minutos, 0)

        Return New Tuple(Of TimeSpan, TimeSpan)(duracao, duracaoAcumulado)
    End Function


#Region "Converters"

    ''' <summary>
    ''' Maps regular-mode lesson DTOs to results. Professor names for every summary are resolved in
    ''' one lookup, using all professor ids of each summary, since a summary can carry several.
    ''' </summary>
    Private Shared Function ConvertToApiModel(toConvert As IEnumerable(Of DTOSumarios), ofertasTurno As List(Of HorarioDocenteConjuntoTurmasAgrupadas)) As List(Of SumarioPesquisaResult)

        If toConvert Is Nothing OrElse Not toConvert.Any() Then
            Return New List(Of SumarioPesquisaResult)
        End If

        Dim result = New List(Of SumarioPesquisaResult)()

        Dim idsProfessores = toConvert.SelectMany(Function(x) x.FKs_Professor)
        Dim nomesProfessores = EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)

        For Each sumario In toConvert
            Dim pp_PrintCodigoMatriz As String = ""
            ' A module code is shown only for vocational-matrix summaries. The module number is
            ' used when it is positive, otherwise the module code text. For example, NumeroModulo
            ' 3 gives "3".
            If sumario.FK_MatrizModuloVocacional > 0 Then
                pp_PrintCodigoMatriz = If(sumario.NumeroModulo > 0, sumario.NumeroModulo.ToString(), sumario.CodModulo)
            End If
            Dim dadosedicao = SumarioPesquisaDadosParaEdicao.FromAulaRegular(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Turma, sumario.FK_Disciplina, sumario.FK_GrupoOpcaoDisciplinar, sumario.FK_TipoDisciplina, sumario.FK_OfertaTurno, sumario.NumeroTurno, ofertasTurno)
            Dim s = New SumarioPesquisaResult(dadosedicao, Models.TipoSumario.Aula, sumario.PK_ProfessorSumario, sumario.DescricaoSumario, sumario.NumeroSumario, sumario.DataGravacao, "descricao atividade: turma/disciplina", pp_PrintCodigoMatriz, sumario.DescricaoModulo, sumario.NumeroTemposDoModulo, sumario.NumeroSumarioAoModulo, "")
            ' IsNumerado is the inverse of the DTO's no-numbering flag.
            s.IsNumerado = Not sumario.sumarioSemNumeracao
            ' This key is what GetSumariosAulasRegular uses to group joint lessons for the
            ' attachment check.
            s.KeyAulasConjuntas = sumario.SumarioAulasConjuntas
            UpdateAssinaturas(s, sumario.FKs_Professor, nomesProfessores)
            result.Add(s)
        Next

        Return result

    End Function

    ''' <summary>
    ''' Maps professional support summaries. The support group fills the activity-description slot,
    ''' and the summary number is 0.
    ''' </summary>
    Private Shared Function ConvertToApiModel(toConvert As IEnumerable(Of BriteRix.DALDTOs.DTOSumarioApoioIndividual)) As List(Of SumarioPesquisaResult)

        If toConvert Is Nothing OrElse Not toConvert.Any() Then
            Return New List(Of SumarioPesquisaResult)
        End If

        Dim result = New List(Of SumarioPesquisaResult)()
        Dim idsProfessores = toConvert.Select(Function(x) x.Fk_Professor())
        Dim nomesProfessores = EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)

        For Each sumario In toConvert
            'profissional nao assinala presencas
            Dim dadosEdicao = SumarioPesquisaDadosParaEdicao.FromApoio(MilaLia.Core.Shared.AppItem.Profissional, ModalidadeDeEnsino.Profissional, sumario.DataSumario, "hora inicio", "hora termo", sumario.Fk_Disciplina, "", {sumario.Grupo}.ToList())
            Dim s = New SumarioPesquisaResult(dadosEdicao, Models.TipoSumario.Apoio, sumario.Pk_SumarioApoio, sumario.DescricaoSumario, 0, sumario.DataGravacao, sumario.Grupo, "", "", 0, 0, "")
            UpdateAssinaturas(s, {sumario.Fk_Professor}.ToList(), nomesProfessores)
            result.Add(s)
        Next

        Return result

    End Function


    ''' <summary>
    ''' Maps regular support summaries in the same way as the professional overload, but tagged with
    ''' the Regular app and mode.
    ''' </summary>
    Private Shared Function ConvertToApiModel(toConvert As IEnumerable(Of TalroZo.DALDTOs.DtoSumarioApoioIndividual)) As List(Of SumarioPesquisaResult)

        If toConvert Is Nothing OrElse Not toConvert.Any() Then
            Return New List(Of SumarioPesquisaResult)
        End If

        Dim result = New List(Of SumarioPesquisaResult)()
        Dim idsProfessores = toConvert.Select(Function(x) x.Fk_Professor())
        Dim nomesProfessores = EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)

        For Each sumario In toConvert
            'ja nao assinala presencas
            Dim dadosedicao = SumarioPesquisaDadosParaEdicao.FromApoio(MilaLia.Core.Shared.AppItem.Regular, ModalidadeDeEnsino.Regular, sumario.DataSumario, "hora inicio", "hora termo", sumario.Fk_Disciplina, "", {sumario.Grupo}.ToList())
            Dim s = New SumarioPesquisaResult(dadosedicao, Models.TipoSumario.Apoio, sumario.Pk_SumarioApoio, sumario.DescricaoSumario, 0, sumario.DataGravacao, sumario.Grupo, "", "", 0, 0, "")
            UpdateAssinaturas(s, {sumario.Fk_Professor}.ToList(), nomesProfessores)
            result.Add(s)
        Next

        Return result

    End Function

    ''' <summary>
    ''' Maps non-teaching activity summaries as TipoSumario.Cargo, carrying the activity ids, turma,
    ''' open flag and enrolled students into the result.
    ''' </summary>
    Private Shared Function ConvertToApiModel(toConvert As IEnumerable(Of DTOSumariosActividadesNaoLectivas)) As List(Of SumarioPesquisaResult)

        If toConvert Is Nothing OrElse Not toConvert.Any() Then
            Return New List(Of SumarioPesquisaResult)
        End If

        Dim result = New List(Of SumarioPesquisaResult)()
        Dim idsProfessores = toConvert.Select(Function(x) x.FK_Professor())
        Dim nomesProfessores = EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)

        For Each sumario In toConvert
            Dim dadosedicao = SumarioPesquisaDadosParaEdicao.FromCargo(sumario.Aplicacao, ModalidadeDeEnsino.Regular, sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_ActividadeNaoLectiva, sumario.FK_ProfessorActividadeNaoLectiva, sumario.FK_Turma, sumario.AtividadeAberta)
            Dim s = New SumarioPesquisaResult(dadosedicao, Models.TipoSumario.Cargo, sumario.PK_SumarioActividadeNaoLectiva, sumario.DescricaoSumario, sumario.NumeroSumario, sumario.DataGravacao, "descricao atividade: ", "", "", 0, 0, sumario.AlunosInscritos)
            UpdateAssinaturas(s, {sumario.FK_Professor}.ToList(), nomesProfessores)
            result.Add(s)
        Next

        Return result

    End Function

    ''' <summary>
    ''' Fills the professor list and the signature text on the given result and returns that same
    ''' instance. Callers ignore the return value.
    ''' </summary>
    Private Shared Function UpdateAssinaturas(source As SumarioPesquisaResult, idsProfs As List(Of Integer), dictNomes As Dictionary(Of Integer, String)) As SumarioPesquisaResult

        Dim professores As List(Of KeyValueItem) = New List(Of KeyValueItem)

        For Each id In idsProfs
            ' Ids with no name in the map are skipped, so a professor without a name adds no
            ' signature.
            If dictNomes.ContainsKey(id) Then
                professores.Add(New KeyValueItem(id, dictNomes(id)))
            End If
        Next

        source.Professores = professores
        ' Names are joined with a bare comma and no space, so two names A and B give "A,B". An
        ' empty list gives an empty string.
        source.AssinaturasTexto = String.Join(",", From x In professores Select x.Value)
        Return source

    End Function

#End Region

End Class
End Namespace
