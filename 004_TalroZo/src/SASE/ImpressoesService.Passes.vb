' Builds report tables about transport passes (`Passe` rows) for one school year, one method per
' report layout. Each method runs one joined query that starts from `FichaTransporte`, then
' resolves student names, parish names and class names through dictionaries filled by other
' services. It then drops rows that fail the caller's filters and copies each remaining row, by
' position, into a new DataTable with fixed columns. Most layouts also add a trip count, which is
' a number of working days multiplied by two. The methods share no state, and each one can be
' called on its own.
Imports MilaLia.Avaliacoes
Imports System.Web

Imports MilaLia.Core.web

Imports i9.Services
Imports MilaLia.Core.util
Imports TalroZo.GLOBAL_
Imports System.Linq
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports i9.Services.CredentialManager
Imports InovarDal.DALSASE
Imports MilaLia.Core.Extensions.DBAux
Imports TalroZo.SASE
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Sase.WebApp.SASEWebService.core

Namespace SASE
Partial Public Class ImpressoesService

#Region "Orgão de Transporte"

    '    PassesTransporte
    'TransportadoraAcompanhamento
    Public Function PreencheTabelaST09(ByVal lpasses As List(Of DTOPasseTransporteV2), ByVal anolectivo As Integer, ByVal idfreguesia As Integer, ByVal nomefreguesia As String) As DataTable
        ' Duplicate passes in the input are collapsed here, and the list is used as the `In`
        ' filter on `Pk_Passe` in the query below.
        Dim lidspasses As List(Of Integer) = lpasses.Select(Function(x) x.PK_PasseTransporte).Distinct.ToList
        Dim UtilService As New GLOBAL_.UtilService
        'Obter mes corrente:)
        Dim mes = Now.Date.Month, lnumerosquefaltam As New List(Of Integer)

        ' Collects months in school-year order, from September up to the current month taken from
        ' the system clock. In November the list is 9, 10, 11; in March it is 9–12 then 1, 2, 3.
        ' Every month from 1 to 12 appears in the sequence, so the loop always reaches `Exit For`.
        For Each num In UtilService.ForXtoY(9, 12).Concat(UtilService.ForXtoY(1, 8))
            lnumerosquefaltam.Add(num)
            If mes = num Then
                Exit For
            End If
        Next

        '1. Obter as passes em si
        Dim tPasses As New DataTable
        ' `Rows.Add` at the end of the loop fills columns by position, so this column order must
        ' match the order of the object array built there.
        tPasses.Columns.Add("NomeTransportadora", GetType(String))
        tPasses.Columns.Add("TabFreguesias_Nome", GetType(String))
        tPasses.Columns.Add("Transportes_Nome", GetType(String))
        tPasses.Columns.Add("Turma", GetType(String))
        tPasses.Columns.Add("Ano", GetType(String))
        tPasses.Columns.Add("NumPasse", GetType(Integer))
        tPasses.Columns.Add("NomeLocal", GetType(String))
        tPasses.Columns.Add("NumViagens", GetType(Integer))
        tPasses.AcceptChanges()

        ' Columns are aliased in lower case, and the loop reads them back by those aliases. Only
        ' `Fk_TipoPasse = 1` and the passes the caller supplied are kept. The filters use columns
        ' from the left-joined tables, so forms without a matching `Passe`/`PasseTipoPasse` row
        ' drop out.
        Dim dtPasses As DataTable = DB.Select(
                                    Passe.Columns.Pk_Passe,
                                    PasseTipoPasse.Columns.NumeroPasse + " numeropasse",
                                    Empresa.Columns.Nome + " nometransportadora",
                                    LocalEntrada.Columns.Designacao + " nomelocalentrada",
                                    LocalEntrada.Columns.Fk_Freguesia + " idfreguesia",
                                    FichaTransporte.Columns.Pk_FichaTransporte + " idfichatransporte",
                                    FichaTransporte.Columns.Fk_AnoEscolar + " idano",
                                    FichaTransporte.Columns.Fk_Aluno + " idaluno").
                                     From(FichaTransporte.Schema).
                                    LeftOuterJoin(Passe.Fk_FichaTransporteColumn, FichaTransporte.Pk_FichaTransporteColumn).
                                    LeftOuterJoin(PasseTipoPasse.Fk_PasseColumn, Passe.Pk_PasseColumn).
                                    LeftOuterJoin(Empresa.Pk_EmpresaColumn, Passe.Fk_EmpresaTransportadoraColumn).
                                    LeftOuterJoin(LocalEntrada.Pk_LocalEntradaColumn, Passe.Fk_LocalEntradaColumn).
                                    Where(FichaTransporte.Columns.AnoLectivo).IsEqualTo(anolectivo).
                                    And(PasseTipoPasse.Columns.Fk_TipoPasse).IsEqualTo(1).
                                    And(Passe.Columns.Pk_Passe).In(lidspasses).
                                    ExecuteDataSet.Tables(0)
        dtPasses.UnNullify

        ' This list is not made distinct, so a student with several passes appears more than once
        ' in the lookups below.
        Dim lidsalunos As List(Of Integer) = dtPasses.Select.Select(Function(x) CInt(x.Item("idaluno"))).ToList
        ' In this report the parish comes from the student, through this student-to-parish
        ' dictionary. The `idfreguesia` column of the entry location is selected but not read
        ' here.
        Dim dvalunos_freguesia = New AlunoService().DaListaIDsFreguesiaPorListaIDsAluno(lidsalunos)
        ' Keyed by parish id; each value exposes `.Freguesia`, which is read later as the parish
        ' name.
        Dim dfreguesias = EnsinoBasico.UtilService.HashFrequesia(dvalunos_freguesia.Values.Distinct.ToList)
        Dim dalunos_nome = New AlunoService().DaDicionarioNomesAlunosPorListaPKs(lidsalunos)
        Dim lidsfichatransporte As List(Of Integer) = dtPasses.Select.Select(Function(x) CInt(x.Item("idfichatransporte"))).ToList
        ' Class names are keyed by `FichaTransporte` id and looked up per row with the
        ' `idfichatransporte` alias.
        Dim dficha_turma = (New TransportesService).GetListaNomeTurmaPorIdsFichaTransporte(lidsfichatransporte)

        '2. Construir a tabela com as passes e alguns dados derivados
        For Each lpasse As DataRow In dtPasses.Rows
            ' `Try` returns 0 when the value is missing, and 0 matches no student in the
            ' dictionaries below.
            Dim k_aluno = CInt(lpasse.Try("idaluno", 0))
            Dim k_aluno_freguesia = If(dvalunos_freguesia.ContainsKey(k_aluno), dvalunos_freguesia(k_aluno), 0)
            ' An `idfreguesia` of 0 means no parish filter. When a filter is set, a student
            ' without a mapped parish gets 0 and is skipped.
            If idfreguesia <> 0 AndAlso k_aluno_freguesia <> idfreguesia Then
                Continue For
            End If

            Dim k_ano = lpasse.Item("idano")
            ' The year is stored as the string from `NomeAbreviadoParaTurma`, which matches the
            ' String type of the `Ano` column.
            Dim ano = New GalmelioDal.DALIDENT.NomeAnoEscolar(k_ano).NomeAbreviadoParaTurma
            Dim nome = If(dalunos_nome.ContainsKey(k_aluno), dalunos_nome(k_aluno), "")
            Dim freguesia = If(dfreguesias.ContainsKey(k_aluno_freguesia), dfreguesias(k_aluno_freguesia).Freguesia, "")
            ' Each missing lookup falls back to an empty string, so a row is still written when a
            ' service returns no entry for it.
            Dim turma = If(dficha_turma.ContainsKey(lpasse.Try("idfichatransporte", 0)),
                                              dficha_turma(lpasse.Try("idfichatransporte", 0)),
                                              "")
            ' Adds up working days for every month from September to the current month. Months
            ' above 8 belong to `anolectivo`, and months 1–8 to the next calendar year. For
            ' `anolectivo` 2023 in October, this is DiasUteisMes(9, 2023) + DiasUteisMes(10,
            ' 2023). The total does not depend on the row, so every row gets the same count.
            Dim numero_ocorrencias = 0
            For Each num In lnumerosquefaltam
                Dim anoreal = If(num > 8, anolectivo, anolectivo + 1)
                Dim lista = (New GLOBAL_.UtilService).DiasUteisMes(num, anoreal)
                numero_ocorrencias += (lista.Select(Function(x) x.Day)).Count
            Next

            ' `NumViagens` is the working-day total doubled; 43 days gives 86.
            tPasses.Rows.Add(New Object() {lpasse.Item("nometransportadora"),
                                                freguesia,
                                                nome,
                                                turma,
                                                ano,
                                                lpasse.Item("numeropasse"),
                                                lpasse.Item("nomelocalentrada"),
                                                numero_ocorrencias * 2})
        Next
        Return tPasses
    End Function

    'TransportadoraFreguesia
    Public Function PreencheTabelaST10(ByVal lpasses As List(Of DTOPasseTransporteV2), ByVal anolectivo As Integer, ByVal mes As Integer, ByVal idturma As Integer, ByVal idano As Integer) As DataTable
        Dim EnsinoBasicoService = New EnsinoBasico.MatriculasNovoLayoutService
        Dim TransportesService As New TransportesService
        '1.1. Obter passes da transportadora por mês

        '1. Obter as passes em si
        Dim tPasses As New DataTable
        ' The column order here must match the positional array passed to `Rows.Add` inside the
        ' loop.
        tPasses.Columns.Add("NomeTransportadora", GetType(String))
        tPasses.Columns.Add("NumPasse", GetType(Integer))
        tPasses.Columns.Add("Nome", GetType(String))
        tPasses.Columns.Add("ValorTotal", GetType(Double))
        tPasses.Columns.Add("ValorAPagar", GetType(Double))
        tPasses.Columns.Add("LocalEntrada", GetType(String))
        tPasses.AcceptChanges()

        ' Filters by school year and by `Passe.Mes`. There is no pass-type condition and no filter
        ' on the `lpasses` argument, so every pass of that month is read.
        Dim dtPasses As DataTable = DB.Select(Passe.Columns.Pk_Passe,
                                              PasseTipoPasse.Columns.NumeroPasse + " numeropasse",
                                              Empresa.Columns.Nome + " nometransportadora",
                                              FichaTransporte.Columns.Fk_Aluno + " idaluno",
                                              FichaTransporte.Columns.Pk_FichaTransporte + " idfichatransporte",
                                              FichaTransporte.Columns.Fk_Turma + " idturma",
                                              FichaTransporte.Columns.Fk_AnoEscolar + " idano",
                                              Passe.Columns.ValorAPagar + " valoraPagar",
                                              Passe.Columns.ValorTotalPasse + " valorTotal",
                                              Passe.Columns.LevantouPasseNoMes + " levantou",
                                              Passe.Columns.Fk_LocalEntrada + " idlocalentrada").
                                     From(FichaTransporte.Schema).
                                     LeftOuterJoin(Passe.Fk_FichaTransporteColumn, FichaTransporte.Pk_FichaTransporteColumn).
                                     LeftOuterJoin(PasseTipoPasse.Fk_PasseColumn, Passe.Pk_PasseColumn).
                                     LeftOuterJoin(Empresa.Pk_EmpresaColumn, Passe.Fk_EmpresaTransportadoraColumn).
                                     Where(FichaTransporte.Columns.AnoLectivo).IsEqualTo(anolectivo).
                                     And(Passe.Columns.Mes).IsEqualTo(mes).
                                     ExecuteDataSet.Tables(0)
        dtPasses.UnNullify
        Dim dalunos_nome = New AlunoService().DaDicionarioNomesAlunosPorListaPKs(dtPasses.Select.Select(Function(x) CInt(x.Item("idaluno"))).ToList)
        Dim dficha_turma = TransportesService.GetListaNomeTurmaPorIdsFichaTransporte(dtPasses.Select.Select(Function(x) CInt(x.Item("idfichatransporte"))).ToList)

        ' Distinct entry-location ids are resolved in one call. The resulting dictionary gives the
        ' `LocalEntrada` text, which is empty when an id has no entry.
        Dim lidslocaisentrada = CType(dtPasses.Distinct("idlocalentrada"), IEnumerable(Of Integer)).ToList
        Dim dlocaisentrada = TransportesService.GetLocaisEntradaPorListaIds(lidslocaisentrada)

        '2. Construir a tabela com as passes e alguns dados derivados
        For Each lpasse As DataRow In dtPasses.Rows
            ' Only rows whose `levantou` flag is true go on. `Try` defaults to False, so a missing
            ' value skips the row.
            Dim levantou = If(lpasse.Try("levantou", False), 1, 0)
            If levantou <> 1 Then Continue For
            Dim k_turma = lpasse.Try("idturma", 0)
            Dim k_ano = lpasse.Try("idano", 0)
            'Filtros
            If idturma <> 0 AndAlso k_turma <> idturma Then Continue For
            If idano <> 0 AndAlso k_ano <> idano Then Continue For
            Dim ano = If(k_ano > 4, k_ano - 4, k_ano)
            Dim nome = If(dalunos_nome.ContainsKey(lpasse.Try("idaluno", 0)),
                          dalunos_nome(lpasse.Try("idaluno", 0)),
                          "")
            Dim k_idlocal = lpasse.Try("idlocalentrada", 0)
            Dim local = If(dlocaisentrada.ContainsKey(k_idlocal), dlocaisentrada(k_idlocal), "")
            ' The `ValorTotal` and `ValorAPagar` values are copied straight from the row into the
            ' Double columns, in the same order as the columns defined above.
            tPasses.Rows.Add(New Object() {lpasse.Item("nometransportadora"), lpasse.Item("numeropasse"), nome, lpasse.Item("valorTotal"), lpasse.Item("valoraPagar"), local})
        Next

        Return tPasses
    End Function

    'TranspAcompHistorico
    Public Function PreencheTabelaST11(ByVal anolectivo As Integer, ByVal mes As Integer, ByVal idtransportadorafiltro As Integer, ByVal idnivelensino As Integer, ByVal dcAnoNivel As Dictionary(Of Integer, Integer)) As DataTable
        Dim EnsinoBasicoService = New EnsinoBasico.MatriculasNovoLayoutService

        '1. Obter as passes em si
        Dim tPasses As New DataTable
        tPasses.Columns.Add("NomeTransportadora", GetType(String))
        tPasses.Columns.Add("TabFreguesias_Nome", GetType(String))
        tPasses.Columns.Add("Transportes_Nome", GetType(String))
        tPasses.Columns.Add("NumPasse", GetType(Integer))
        tPasses.Columns.Add("NomeLocal", GetType(String))
        tPasses.Columns.Add("NumViagens", GetType(Integer))
        tPasses.AcceptChanges()

        ' The query is the same join as the first report, plus the company id, the pickup flag and
        ' the school year. It keeps only the requested `mes`.
        Dim dtPasses As DataTable = DB.Select(Passe.Columns.Pk_Passe,
                                              PasseTipoPasse.Columns.NumeroPasse + " numeropasse",
                                              Passe.Columns.Fk_EmpresaTransportadora + " idtransportadora",
                                              Empresa.Columns.Nome + " nometransportadora",
                                              LocalEntrada.Columns.Designacao + " nomelocalentrada",
                                              LocalEntrada.Columns.Fk_Freguesia + " idfreguesia",
                                              FichaTransporte.Columns.Fk_Aluno + " idaluno",
                                              Passe.Columns.LevantouPasseNoMes + " levantou",
                                              FichaTransporte.Columns.Fk_AnoEscolar + " ano").
                                     From(FichaTransporte.Schema).
                                     LeftOuterJoin(Passe.Fk_FichaTransporteColumn, FichaTransporte.Pk_FichaTransporteColumn).
                                     LeftOuterJoin(PasseTipoPasse.Fk_PasseColumn, Passe.Pk_PasseColumn).
                                     LeftOuterJoin(Empresa.Pk_EmpresaColumn, Passe.Fk_EmpresaTransportadoraColumn).
                                     LeftOuterJoin(LocalEntrada.Pk_LocalEntradaColumn, Passe.Fk_LocalEntradaColumn).
                                     Where(FichaTransporte.Columns.AnoLectivo).IsEqualTo(anolectivo).
                                     And(Passe.Columns.Mes).IsEqualTo(mes).
                                     ExecuteDataSet.Tables(0)
        dtPasses.UnNullify

        ' Here the parish comes from the entry location's `Fk_Freguesia`, not from the student.
        Dim dfreguesias = EnsinoBasico.UtilService.HashFrequesia(dtPasses.Select.Select(Function(x) CInt(x.Item("idfreguesia"))).ToList)
        Dim dalunos_nome = New AlunoService().DaDicionarioNomesAlunosPorListaPKs(dtPasses.Select.Select(Function(x) CInt(x.Item("idaluno"))).ToList)

        '2. Construir a tabela com as passes e alguns dados derivados
        For Each lpasse As DataRow In dtPasses.Rows
            ' The company filter applies only when `idtransportadorafiltro` is non-zero.
            Dim k_transportadora = CInt(lpasse.Item("idtransportadora"))

            'Filtros

            If idtransportadorafiltro <> 0 AndAlso k_transportadora <> idtransportadorafiltro Then Continue For
            Dim k_ano = CInt(lpasse.Item("ano"))
            'Filtrar por nivel
            If idnivelensino <> 0 AndAlso (Not dcAnoNivel.ContainsKey(k_ano) OrElse dcAnoNivel(k_ano) <> idnivelensino) Then Continue For
            ' As in the other monthly reports, passes not picked up that month are skipped after
            ' the filters.
            Dim levantou = If(lpasse.Try("levantou", False), 1, 0)
            If levantou <> 1 Then Continue For

            Dim freguesia = If(dfreguesias.ContainsKey(lpasse.Try("idfreguesia", 0)),
                               dfreguesias(lpasse.Try("idfreguesia", 0)).Freguesia,
                               "")
            Dim nome = If(dalunos_nome.ContainsKey(lpasse.Try("idaluno", 0)),
                          dalunos_nome(lpasse.Try("idaluno", 0)),
                          "")

            'calcular numero de viagens:
            Dim ano2 = If(mes > 8, anolectivo, anolectivo + 1)
            Dim lista = (New GLOBAL_.UtilService).DiasUteisMes(mes, ano2)
            ' The count does not depend on the row, so every row gets the same working-day count,
            ' later doubled in `NumViagens`.
            Dim num_viagens = (lista.Select(Function(x) x.Day)).Count


            ' The location name comes straight from the joined `Designacao`, without a separate
            ' lookup.
            Dim local = lpasse.Item("nomelocalentrada")
            tPasses.Rows.Add(New Object() {lpasse.Item("nometransportadora"), freguesia, nome, lpasse.Item("numeropasse"), local, num_viagens * 2})
        Next

        Return tPasses
    End Function


    ''' <summary>
    ''' `anocivil` is used only in the working-day fallback below. `idanof` and `idturmaf` act as
    ''' filters when non-zero.
    ''' </summary>
    Public Function PreencheTabelaST12(anolectivo As Integer, mes As Integer, anocivil As Integer, idanof As Integer, idturmaf As Integer) As DataTable
        '    PassesTransporte
        'TransportadoraAcompanhamento
        '1. Obter as passes em si
        Dim tPasses As New DataTable
        tPasses.Columns.Add("NomeTransportadora", GetType(String))
        tPasses.Columns.Add("TabFreguesias_Nome", GetType(String))
        tPasses.Columns.Add("Transportes_Nome", GetType(String))
        tPasses.Columns.Add("Turma", GetType(String))
        tPasses.Columns.Add("Ano", GetType(Integer))
        tPasses.Columns.Add("NumPasse", GetType(Integer))
        tPasses.Columns.Add("NomeLocal", GetType(String))
        tPasses.Columns.Add("TipoPasse", GetType(String))
        tPasses.Columns.Add("ValorAPagar", GetType(Double))
        tPasses.Columns.Add("NumViagens", GetType(Integer))
        tPasses.AcceptChanges()

        ' Same join as the earlier monthly reports, plus `TipoPasse` for the pass description and
        ' `NomeTurma` read directly from the form.
        Dim dtPasses As DataTable = DB.Select(
                                    Passe.Columns.Pk_Passe,
                                    PasseTipoPasse.Columns.NumeroPasse + " numeropasse",
                                    TipoPasse.Columns.Descricao + " tipopasse",
                                    Empresa.Columns.Nome + " nometransportadora",
                                    FichaTransporte.Columns.Fk_Aluno + " idaluno",
                                    FichaTransporte.Columns.Fk_Turma + " idturma",
                                    FichaTransporte.Columns.NomeTurma + " nometurma",
                                    FichaTransporte.Columns.Fk_AnoEscolar + " idano",
                                    LocalEntrada.Columns.Fk_Freguesia + " idfreguesia",
                                    LocalEntrada.Columns.Designacao + " nomelocalentrada",
                                    Passe.Columns.ValorAPagar + " valoraPagar",
                                    Passe.Columns.LevantouPasseNoMes + " levantou").
                                     From(FichaTransporte.Schema).
                                    LeftOuterJoin(Passe.Fk_FichaTransporteColumn, FichaTransporte.Pk_FichaTransporteColumn).
                                    LeftOuterJoin(PasseTipoPasse.Fk_PasseColumn, Passe.Pk_PasseColumn).
                                    LeftOuterJoin(Empresa.Pk_EmpresaColumn, Passe.Fk_EmpresaTransportadoraColumn).
                                    LeftOuterJoin(LocalEntrada.Pk_LocalEntradaColumn, Passe.Fk_LocalEntradaColumn).
                                    LeftOuterJoin(TipoPasse.Pk_TipoPasseColumn, PasseTipoPasse.Fk_TipoPasseColumn).
                                    Where(FichaTransporte.Columns.AnoLectivo).IsEqualTo(anolectivo).
                                    And(Passe.Columns.Mes).IsEqualTo(mes).
                                    ExecuteDataSet.Tables(0)
        dtPasses.UnNullify
        ' The day count is first read from `MesOperacional` for this school year and month.
        Dim ndias = DB.Select(MesOperacional.Columns.NDias).From(MesOperacional.Schema).
                    Where(MesOperacional.Columns.Ano).IsEqualTo(anolectivo) _
                    .And(MesOperacional.Columns.Mes).IsEqualTo(mes) _
                    .ExecuteScalar(Of Integer)()
        ' When the stored count comes back as 0, working days are counted from the calendar using
        ' the caller's `anocivil`. Unlike the previous report, the year is not derived from
        ' `anolectivo`.
        If ndias = 0 Then
            Dim lista = (New GLOBAL_.UtilService).DiasUteisMes(mes, anocivil)
            ndias = (lista.Select(Function(x) x.Day)).Count
        End If
        Dim dfreguesias = EnsinoBasico.UtilService.HashFrequesia(dtPasses.Select.Select(Function(x) CInt(x.Item("idfreguesia"))).ToList)
        Dim dalunos_nome = New AlunoService().DaDicionarioNomesAlunosPorListaPKs(dtPasses.Select.Select(Function(x) CInt(x.Item("idaluno"))).ToList)

        '2. Construir a tabela com as passes e alguns dados derivados
        For Each lpasse As DataRow In dtPasses.Rows
            'Filtrar só os que levantaram
            Dim levantou = If(lpasse.Try("levantou", False), 1, 0)
            ' Rows without a pickup in the month are skipped before the class and year filters.
            If levantou <> 1 Then Continue For
            Dim k_turma = lpasse.Try("idturma", 0)
            Dim k_ano = lpasse.Try("idano", 0)
            'Filtros
            If idturmaf <> 0 AndAlso k_turma <> idturmaf Then Continue For
            If idanof <> 0 AndAlso k_ano <> idanof Then Continue For

            ' Years above 4 are shifted down by four, so year 6 becomes 2 and year 3 stays 3. The
            ' result goes into the Integer `Ano` column.
            Dim ano = If(k_ano > 4, k_ano - 4, k_ano)
            Dim freguesia = If(dfreguesias.ContainsKey(lpasse.Try("idfreguesia", 0)),
                               dfreguesias(lpasse.Try("idfreguesia", 0)).Freguesia,
                               "")
            Dim nome = If(dalunos_nome.ContainsKey(lpasse.Try("idaluno", 0)),
                          dalunos_nome(lpasse.Try("idaluno", 0)),
                          "")
            ' `NumViagens` is the same `ndias * 2` for every row. The class name comes from the
            ' query, not from the transport service.
            tPasses.Rows.Add(New Object() {lpasse.Item("nometransportadora"),
                                           freguesia, nome, CType(lpasse.Item("nometurma"), String),
                                                  ano,
                                                  lpasse.Item("numeropasse"),
                                                  lpasse.Item("nomelocalentrada"), lpasse.Item("tipopasse"), lpasse.Item("valoraPagar"),
                                                  ndias * 2})
        Next
        Return tPasses
    End Function

#End Region

End Class
End Namespace
