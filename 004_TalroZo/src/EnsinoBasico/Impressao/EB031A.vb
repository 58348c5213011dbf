' Builds one report row per enrolment in a class for a chosen period, showing for each discipline
' two absence counts, a grade or annotation and a grade-type flag, followed by an end-of-period
' situation or mention and legend texts. A single grouped query over enrolments up to the period
' end drives everything. Its distinct enrolment, student and situation ids feed batch lookups of
' curricular situations, absences, grades, names and situation records. Each enrolment row is then
' filtered and converted into a positional list of cells while the legend collections fill up. The
' table is post-processed, stamped with the legends and sorted.
Imports InovarDal.SubSonicHelper.SQL
Imports System.Linq
Imports MilaLia.Core.Extensions.EF.DbContext
Imports MilaLia.Core.Extensions.EF.Repositorios
Imports MilaLia.Core.Extensions.EF.ConclusaoCiclo
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports System.Data.SqlClient
Imports InovarDal

Namespace EnsinoBasico.Impressao
Public Class EB031A

  ''' <summary>
  ''' lDatasPeriodo is read by index in start/end pairs: 0–1, 2–3 and 4–5 for periods 1, 2 and 3.
  ''' Indices 2 and 4 are read for every row whatever the period. If periodo is not 1, 2 or 3,
  ''' dataFim keeps Date's default value.
  ''' </summary>
  Public Function Listar(pkTurma As Integer, periodo As Integer, lDisciplinas As IEnumerable(Of DALDTOs.DTODisciplinasTurma), _
                         ordemProcesso As Boolean, faltasPorPeriodo As Boolean, anoLectivo As Integer, lDatasPeriodo As List(Of Date), _
                         ordenarAlfa As Boolean, dadosTrancados As Boolean, formatoNome As FormatoNomeAluno, preencherAverbamentos As Boolean) As DataTable
    Dim utilServ As New GLOBAL_.UtilService
    Dim serv As New MatriculasNovoLayoutService
    Dim servF As New FaltasServiceNovoLayout
    Dim utils As New UtilService
    Dim servMatricula As New MatriculaService
    Dim lAlineas As New List(Of String)
    Dim ProvasEstatutoAluno As New Dictionary(Of String, Integer)
    Dim lSitMatAInserir As New List(Of Integer)
    ' When faltasPorPeriodo is False, the absence window starts at index 0, so counts accumulate
    ' from the first date up to the end of the chosen period. For example, period 2 uses dates 0
    ' to 3 when it is False and dates 2 to 3 when it is True.
    Dim dataInicio As Date = lDatasPeriodo(0)
    Dim dataFim As Date
    If faltasPorPeriodo Then
      Select Case periodo
        Case 1
          dataFim = lDatasPeriodo(1)
        Case 2
          dataInicio = lDatasPeriodo(2)
          dataFim = lDatasPeriodo(3)
        Case 3
          dataInicio = lDatasPeriodo(4)
          dataFim = lDatasPeriodo(5)
      End Select
    Else
      Select Case periodo
        Case 1
          dataFim = lDatasPeriodo(1)
        Case 2
          dataFim = lDatasPeriodo(3)
        Case 3
          dataFim = lDatasPeriodo(5)
      End Select
    End If


    ' Rows are added positionally from linha.ToArray, so the order of the linha.Add calls below
    ' must follow this column order exactly: number, name, then FJ/FI/CF/Positiva for each
    ' discipline in lDisciplinas order, then the five trailing columns.
    Dim dt As New DataTable
    dt.Columns.Add("Num_Matricula", GetType(String))
    dt.Columns.Add("Nome", GetType(String))
    For i = 1 To lDisciplinas.Count
      dt.Columns.Add("FJ" & i, GetType(String))
      dt.Columns.Add("FI" & i, GetType(String))
      dt.Columns.Add("CF" & i, GetType(String))
      dt.Columns.Add("Positiva" & i, GetType(Integer))
    Next
    dt.Columns.Add("Averbamentos", GetType(String))
    dt.Columns.Add("Num_Processo", GetType(Integer))
    dt.Columns.Add("Alineas", GetType(String))
    dt.Columns.Add("LegendaNotas", GetType(String))
    dt.Columns.Add("NomeCompleto", GetType(String))
    dt.AcceptChanges()

    ' Each key is a column expression and each value is its alias. The keys are reused verbatim in
    ' the GROUP BY, so every non-aggregated selected field is grouped and the ISNULL expression
    ' appears identically in both places.
    Dim listaCampos As New Dictionary(Of String, String)
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.Pk_Matricula) = "PK_Matricula"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.Fk_Aluno) = "IDAluno"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma) = "NumeroOrdem"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.Fk_Nivel) = "IDNivel"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma) = "IDAnoNaTurma"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.NaoSujeitoAvaliacao) = "NaoAvaliacao"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao) = "IDNaoAval"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.Fk_AlineaAverbamento) = "IDAlineaAverbamento"
    listaCampos.Item("ISNULL(" + DALENSINOBASICO.Matricula.Columns.AlunoPIEF + ", 0)") = "PIEF"
    listaCampos.Item(DALENSINOBASICO.Matricula.Columns.DataConclusaoPIEF) = "DataConclusaoPIEF"

    ' Returns one row per distinct combination of the listed fields, carrying the lowest situation
    ' id and the latest situation date. Only enrolments of the class dated on or before dataFim
    ' are included, and both values are passed as parameters.
    Dim dt3 As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                                 DALENSINOBASICO.DB.Select("MIN(" + DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula + ") IDSituacao",
                                                        "MAX(" + DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula + ") DataSituacao",
                                                        String.Join(", ", listaCampos.Select(Function(x) x.Key + " " + x.Value))).From(DALENSINOBASICO.Matricula.Schema).BuildSqlStatement _
                                      + " WHERE " + DALENSINOBASICO.Matricula.Columns.Fk_Turma + " = @pkTurma AND " + utilServ.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.Columns.DataMatricula, "@dataTermo") + _
                                      " GROUP BY " + String.Join(", ", listaCampos.Keys),
                                                        MilaLia.Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                                                        MilaLia.Core.SQL.Parameter(Of Date)("dataTermo", dataFim.Date))
    ' These distinct id lists let each service load data for all enrolments at once, instead of
    ' once per row.
    Dim lMatriculas As List(Of Integer) = Extensions.Data.DataTables.Distinct(dt3, "PK_Matricula")
    Dim lDiscs As List(Of Integer) = (From x As DALDTOs.DTODisciplinasTurma In lDisciplinas Select x.PK_Disciplina).ToList
    Dim ocs As List(Of Integer) = (From x In lDisciplinas Select x.FK_OfertaCurricular).ToList
    Dim dicAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(Extensions.Data.DataTables.Distinct(dt3, "IDAluno"))

    ' Keys have the form "pkMatricula#FK_OfertaCurricular", which is rebuilt at the lookup below.
    ' Only the first list entry is used, as an integer.
    Dim dicSituacoesMatriculas As Dictionary(Of String, List(Of String)) = serv.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, ocs, 1)
    Dim dtFaltas As DataTable = servF.DaListaNumeroFaltasPorPeriodo(lMatriculas, dataInicio, dataFim, lDiscs, periodo, False, False)
    Dim dtNotas As DataTable = serv.DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, lDiscs, lMatriculas, periodo)
    Dim dhSitu As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula) = UtilService.HashSituacao(Extensions.Data.DataTables.Distinct(dt3, "IDSituacao"))
    Dim dicNomes As Dictionary(Of Integer, String) = GLOBAL_.AlunoService.GetNomeAlunoFormatado(Of Integer)(dicAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

    ' Filler text used for every empty or zero cell: "--" when dadosTrancados is set, otherwise
    ' empty.
    Dim dadosTrancadosString = If(dadosTrancados, "--", "")

    For Each row As DataRow In dt3.Rows
      ' Missing PIEF fields default to False and 1900-01-01. The start dates of periods 2 and 3
      ' (indices 2 and 4) are passed along with the period.
      If servMatricula.VerificaSeAlunoPIEFDeveAparecerNaPauta(MilaLia.Core.Extensions.Data.DataRows.Try(row, "PIEF", False),
                                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "DataConclusaoPIEF", New Date(1900, 1, 1)),
                                                              periodo,
                                                              lDatasPeriodo(2),
                                                              lDatasPeriodo(4)) = False Then
        Continue For
      End If

      Dim dataSituacao As Date = MilaLia.Core.Extensions.Data.DataRows.Try(row, "DataSituacao", New Date(1900, 1, 1))
      Dim idSituacao As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(row, "IDSituacao", 0)
      ' For situation 11, the row is dropped when the situation date is before the end of the
      ' chosen period. For example, in period 2 a date earlier than lDatasPeriodo(3) skips the
      ' student.
      If idSituacao = 11 Then
        'transferido-futuro
        Select Case periodo
          Case 1
            If dataSituacao.Date < lDatasPeriodo(1).Date Then
              Continue For
            End If
          Case 2
            If dataSituacao.Date < lDatasPeriodo(3).Date Then
              Continue For
            End If
          Case 3
            If dataSituacao.Date < lDatasPeriodo(5).Date Then
              Continue For
            End If
        End Select
      End If

      Dim pkMatricula As Integer = CInt(row("PK_Matricula"))
      Dim idAlineaAverbamento As Integer = 0
      If row("IDAlineaAverbamento") IsNot DBNull.Value Then idAlineaAverbamento = CInt(row("IDAlineaAverbamento"))

      ' Used below so that grades are only read for periods this enrolment covers. Absences are
      ' still counted either way.
      Dim lPeriodos As List(Of Integer) = servMatricula.Get_PeriodosQueDataMatriculaAbrange(pkMatricula)

      ' Dictionary indexer: a student id missing from dicAlunos raises KeyNotFoundException.
      Dim identAluno As IdentAluno = dicAlunos(CInt(row("IDAluno")))

      Dim linha As New List(Of String)
      ' A missing order number becomes "0" and then the filler. With ordemProcesso, the process
      ' number replaces it, and a process number of 0 also shows as filler.
      Dim numeroOrdem As String = MilaLia.Core.Extensions.Data.DataRows.Try(row, "NumeroOrdem", "0")
      If ordemProcesso Then numeroOrdem = CStr(identAluno.NumeroProcesso)
      linha.Add(If(numeroOrdem = "0", dadosTrancadosString, numeroOrdem))
      linha.Add(dicNomes(identAluno.Pk_IdentAluno))

      Dim motivoAveriguar As String = ""
      ' When set, this reason later blanks every discipline's grade cell and replaces the final
      ' situation/mention cell.
      If MilaLia.Core.Extensions.Data.DataRows.Try(row, "NaoAvaliacao", False) Then
        Dim nao As New MotivoNaoSujeitoAvaliacao(MilaLia.Core.Extensions.Data.DataRows.Try(row, "IDNaoAval", 0))
        motivoAveriguar = nao.Motivo
      End If
      For Each dtdt As DALDTOs.DTODisciplinasTurma In lDisciplinas
        Dim valorNotaFinal As String = dadosTrancadosString
        Dim faltasPositivas As Integer = 0
        Dim faltasInjustificadas As Integer = 0
        Dim faltasJustificadas As Integer = 0
        ' Stays -1 unless a grade row is found, in which case it becomes 1 or 0 from PositivaNota.
        Dim TipoProva As Integer = -1 'ignorada, compoentes não calculadoras e normais

        Dim key As String = CStr(pkMatricula) & "#" & CStr(dtdt.FK_OfertaCurricular)
        If dicSituacoesMatriculas.ContainsKey(key) Then
          ' The variable holds the enrolment's curricular-situation code here, not an absence
          ' count, and is never written to the row. Code 5 shows "NF", and its legend entry gets
          ' order 999 so it sorts last.
          faltasJustificadas = CInt(dicSituacoesMatriculas(key)(0))
        End If
        If faltasJustificadas = 5 Then 'não frequenta a disciplina
          valorNotaFinal = "NF"
          lSitMatAInserir.Add(5)
          ProvasEstatutoAluno("NF » Não Frequenta") = 999
        Else

          'vai buscar notas, faltas, alineas
          Dim stringFiltros As String = "Fk_Matricula = " & CStr(pkMatricula) & " AND " & _
                                        "Fk_Disciplina = " & CStr(dtdt.PK_Disciplina) & " AND " & _
                                        "Fk_GrupoOpcaoDisciplinar = " & CStr(dtdt.FK_GrupoOpcaoDisciplinar)

          Dim rws As DataRow() = dtFaltas.Select(stringFiltros)
          For Each rDB As DataRow In rws
            Dim nFaltas As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(rDB, "Faltas", 0)
            ' Types 1 and 3 add to the second absence cell and type 4 to the first; other types
            ' are ignored. For example, rows (1,2), (3,1) and (4,5) give 3 and 5.
            Select Case MilaLia.Core.Extensions.Data.DataRows.Try(rDB, "Fk_TipoFalta", 0)
              Case 1
                faltasInjustificadas += nFaltas
              Case 3
                faltasInjustificadas += nFaltas
              Case 4
                faltasPositivas += nFaltas
            End Select
          Next

          If lPeriodos.Contains(periodo) Then
            ' If several grade rows match, the last one wins, because valorNotaFinal is
            ' overwritten on each.
            Dim rwsN As DataRow() = dtNotas.Select(stringFiltros)
            For Each rDBN As DataRow In rwsN
              Dim tipoNota As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "Fk_Alinea", 0)
              If MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "ValorNota") <> "" Then
                'tem nota
                Dim valor As String = MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "ValorNota", "")
                Dim descr As String = MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "DescricaoNota", "")
                valorNotaFinal = valor
                TipoProva = If(MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "PositivaNota", False), 1, 0)
                ' Non-numeric grades are added to the grade legend with OrdemNota as their sort
                ' key. A repeated text overwrites its earlier order.
                If IsNumeric(valor) = False Then
                  ProvasEstatutoAluno(valor & " » " & descr) = MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "OrdemNota", 0)
                End If
              ElseIf tipoNota <> 0 Then
                Dim valor As String = MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "ValorAlinea", "")
                Dim descr As String = MilaLia.Core.Extensions.Data.DataRows.Try(rDBN, "DescricaoAlinea", "")
                valorNotaFinal = valor
                lAlineas.Add(valor & " » " & descr)
              End If
            Next
          End If
        End If

        If motivoAveriguar <> "" Then valorNotaFinal = dadosTrancadosString
        ' Zero counts show as filler. These four adds fill FJ, FI, CF and Positiva in that order.
        linha.Add(If(faltasPositivas = 0, dadosTrancadosString, CStr(faltasPositivas)))
        linha.Add(If(faltasInjustificadas = 0, dadosTrancadosString, CStr(faltasInjustificadas)))
        linha.Add(valorNotaFinal)
        linha.Add(CStr(TipoProva))
      Next

      Dim strMatric As String = ""

      Dim idSit As Integer = idSituacao
      Dim dataSit As Date = dataSituacao
      ' Dictionary indexer, so the situation id must be among those loaded from the distinct
      ' IDSituacao values.
      Dim sitMat As InovarDal.DALMISI.SituacaoMatricula = dhSitu.Item(idSit)
      ' For ids other than 1, 4 and 6 with a valid date no later than dataFim, the text is
      ' "abbreviation - dd/mm/yyyy". For id 4 the text is shown only if the date falls before the
      ' next period's start date, and it is always shown in period 3.
      If idSit.IsIn(1, 4, 6) = False AndAlso utilServ.EData(dataSit) AndAlso dataSit <= dataFim Then
        strMatric = sitMat.Abreviatura & " - " & dataSit.To_ddmmyyyy_ZeroPadded
      Else
        If idSit = 4 Then 'transferido
          Dim desc As String = sitMat.Abreviatura & " - " & dataSit.To_ddmmyyyy_ZeroPadded
          Select Case periodo
            Case 1
              strMatric = If(dataSit < lDatasPeriodo(2), desc, "")
            Case 2
              strMatric = If(dataSit < lDatasPeriodo(4), desc, "")
            Case 3
              strMatric = desc
          End Select
        End If
      End If

      ' Cutoff date for adding the situation to the legend. For id 4 it matches the next-period
      ' start used above, or the situation date itself in period 3.
      Dim dataSitParaMencao As Date = dataFim
      If idSit = 4 Then
        Select Case periodo
          Case 1
            dataSitParaMencao = lDatasPeriodo(2)
          Case 2
            dataSitParaMencao = lDatasPeriodo(4)
          Case 3
            dataSitParaMencao = dataSit
        End Select
      End If

      ' Each distinct non-enrolled situation enters the legend once, with order 999.
      If utilServ.GetSituacoesMatriculado.Contains(idSit) = False AndAlso utilServ.EData(dataSit) AndAlso dataSit <= dataSitParaMencao Then
        If Not lSitMatAInserir.Contains(idSit) Then
          lSitMatAInserir.Add(idSit)
          ProvasEstatutoAluno(sitMat.Abreviatura & " » " & sitMat.Descricao) = 999
        End If
      End If

      'Mencao final
      If Trim(strMatric) = "" Then
        ' A mention is only computed when no situation text was set, and only in period 3 or for
        ' PIEF enrolments. An averbamento alinea takes precedence over the service mention.
        If periodo = 3 OrElse serv.CheckAlunoPIEF(pkMatricula) Then
          If idAlineaAverbamento <> 0 Then
            Dim alinea = New TabelaAvaliacaoAlinea(idAlineaAverbamento)
            strMatric = alinea.Valor
            lAlineas.Add(alinea.Valor & " » " & alinea.Descricao)
          Else
            strMatric = serv.ListarMencaoByIdMatricula(pkMatricula, pkTurma)
          End If
        End If
      End If

      If motivoAveriguar <> "" Then strMatric = motivoAveriguar

      linha.Add(strMatric)
      ' The two empty strings fill Alineas and LegendaNotas; they are overwritten once all rows
      ' exist.
      linha.Add(CStr(identAluno.NumeroProcesso))
      linha.Add("")
      linha.Add("")
      linha.Add(identAluno.Nome)
      dt.Rows.Add(linha.ToArray)
    Next

    dt.AcceptChanges()

    ' Legend texts are ordered by their stored order value, so the 999 entries come after the
    ' ordered grade texts.
    Dim LegendaNotas As List(Of String) = (From x In ProvasEstatutoAluno.OrderBy(Function(x) x.Value) Select x.Key).ToList

    ' dt is replaced by the service result before the legends and averbamento blanking are
    ' applied, so the service still sees the averbamento values.
    dt = utils.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dt, "Averbamentos", pkTurma, LegendaNotas)

    'Legenda de Alíneas
    Dim legendaString As String = String.Join("; ", lAlineas.Distinct)
    ' Every row receives the same two legend strings, with duplicate entries removed.
    Dim legendaStringNotas As String = String.Join("; ", LegendaNotas.Distinct)
    For Each dr As DataRow In dt.Rows
      dr("Alineas") = legendaString
      dr("LegendaNotas") = legendaStringNotas
      dr.AcceptChanges()
    Next

    Dim campo As String = "NomeCompleto"
    ' Alphabetical order sorts by full name; otherwise rows are sorted by process number or by the
    ' first column.
    If Not ordenarAlfa Then campo = If(ordemProcesso, "Num_Processo", "Num_Matricula")

    ' Blanking happens after the service call above, so that call works with the real values even
    ' when they are not shown.
    If preencherAverbamentos = False Then
      For Each dr As DataRow In dt.Rows
        dr("Averbamentos") = ""
        dr.AcceptChanges()
      Next
    End If

    Listar = GLOBAL_.UtilService.SortDT(Of Integer)(dt, campo, True)
  End Function


End Class
End Namespace
