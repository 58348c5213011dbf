' Builds the report table for one class and period: one row per enrolment, holding order number,
' shortened name, level, year, a grade and a pass flag for each discipline, two absence totals, a
' remark and the process number. Enrolments, situations, absences and grades are each fetched once
' up front. Each row is then assembled from in-memory lookups and `DataTable.Select` filters. The
' legend text gathered along the way is copied onto every row before the table is sorted. Rows are
' filled only when `AnoLectivoService.HasDataIntercalar` is true for the period and class;
' otherwise the table comes back with its columns and no rows.
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace EnsinoBasico.Impressao
Public Class EB013A
    Public Function Listar(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal lDisciplinas As List(Of TalroZo.DALDTOs.DTODisciplina), ByVal ordemProcesso As Boolean, ByVal faltasPorPeriodo As Boolean, ByVal anoLectivo As Integer, ByVal lDatasPeriodo As List(Of Date), ByVal ordenarAlfa As Boolean, ByVal MostrarCFNaPauta As Boolean) As DataTable

        Dim listaLegendaAlineas As New List(Of String)
        Dim listaNotas As New Dictionary(Of String, Integer)
        Dim ProfessorService As New ProfessorService
        Dim mBD As New MatriculaService
        Dim nlMBD As New MatriculasNovoLayoutService
        Dim FaltasService As New FaltasService
        Dim auxFaltas As New FaltasServiceNovoLayout
        Dim utilsGlobalService As New TalroZo.GLOBAL_.UtilService

        ' `lDatasPeriodo` is read as start/end pairs: indices 0/1 for period 1, 2/3 for period 2
        ' and 4/5 for period 3, so it needs at least six dates. With `faltasPorPeriodo` the window
        ' is that period's own pair. Without it, the window runs from index 0 to the period's end,
        ' so period 2 covers dates 0 through 3. A period outside 1–3 leaves `fim` at the default
        ' `Date` value.
        Dim inicio As DateTime = lDatasPeriodo(0)

        Dim fim As DateTime
        If faltasPorPeriodo Then
            Select Case periodo
                Case 1
                    fim = lDatasPeriodo(1)
                Case 2
                    inicio = lDatasPeriodo(2)
                    fim = lDatasPeriodo(3)
                Case 3
                    inicio = lDatasPeriodo(4)
                    fim = lDatasPeriodo(5)
            End Select
        Else
            Select Case periodo
                Case 1
                    fim = lDatasPeriodo(1)
                Case 2
                    fim = lDatasPeriodo(3)
                Case 3
                    fim = lDatasPeriodo(5)
            End Select
        End If


        Dim objTurma As New Turma(pkTurma)

        Dim Fk_Ano As Integer = objTurma.Fk_Ano

        Dim dtSource As New DataTable

        dtSource.Columns.Add("NumOrdem", GetType(String))
        dtSource.Columns.Add("Nome", GetType(String))
        dtSource.Columns.Add("Nivel", GetType(String))
        dtSource.Columns.Add("Ano", GetType(String))

        ' Columns are added per discipline in list order, and rows are later added positionally
        ' from an array, so values must follow this exact order. With 3 disciplines the table has
        ' 4 + 6 + 4 = 14 columns before the legends.
        For i As Integer = 1 To lDisciplinas.Count
            dtSource.Columns.Add("CF" & i, GetType(String))
            dtSource.Columns.Add("Positiva" & i, GetType(String))
        Next

        dtSource.Columns.Add("FJ", GetType(String))
        dtSource.Columns.Add("FI", GetType(String))
        dtSource.Columns.Add("Averbamentos", GetType(String))
        dtSource.Columns.Add("NumProcesso", GetType(String))


        dtSource.AcceptChanges()

        If AnoLectivoService.HasDataIntercalar(periodo, pkTurma) Then

            ' Groups by the enrolment key plus its descriptive columns, so each result row stands
            ' for one enrolment of the class. The situation is the minimum and the situation date
            ' the maximum within that group.
            Dim dt = InovarDal.DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min),
                                                         New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                                                         New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(Matricula.Fk_AlineaAverbamentoColumn, "IDAlineaAverbamento", AggregateFunction.GroupBy)).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet()

            Dim tabelaMatriculas As DataTable = dt.Tables(0)

            Dim lMatriculas As List(Of Integer) = DataTables.Distinct(tabelaMatriculas, "PK_Matricula")

            Dim lDisciplinasOC As List(Of Integer) = (From x In lDisciplinas Select x.Pk_OfertaCurricular).ToList
            Dim lPkDisciplinas As List(Of Integer) = (From x In lDisciplinas Select x.Pk_Disciplina).ToList

            ' Year-in-class and level ids are merged into one list because both are looked up in
            ' the same `dAnos` dictionary below.
            Dim lAnos As List(Of Integer) = DataTables.Distinct(tabelaMatriculas, "IDAnoNaTurma").Concat(DataTables.Distinct(tabelaMatriculas, "IDNivel")).ToList

            Dim dAnos As Dictionary(Of Integer, NomeAnoEscolar) = utilsGlobalService.DaListaNomeAnoEscolar(lAnos)

            Dim dAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(DataTables.Distinct(tabelaMatriculas, "IDAluno"))

            ' Keys have the form "enrolment#curricular offer". The first entry of each list is
            ' later read as the situation id of that enrolment line.
            Dim dFasesMatricula As Dictionary(Of String, List(Of String)) = nlMBD.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lDisciplinasOC, 1)

            ' Absences for every enrolment and discipline are loaded once. They are then filtered
            ' per row with the same criteria string used for grades.
            Dim dtNumFaltas As DataTable = auxFaltas.DaListaNumeroFaltasPorPeriodo(lMatriculas, inicio, fim, lPkDisciplinas, periodo, False, False)

            Dim dtNotas As DataTable = nlMBD.DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, lPkDisciplinas, lMatriculas, periodo)

            Dim cfg As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

            ' Chooses between two ways of counting absences: summing per discipline from
            ' `dtNumFaltas`, or taking per-enrolment totals from a separate query.
            Dim temPDA As Boolean = New UtilService().VerificaSePDAsPorDisciplina(pkTurma)

            For Each row As DataRow In tabelaMatriculas.Rows

                Dim pkMatricula As Integer = row("PK_Matricula")

                Dim lPkAverbamento As Integer = 0
                ' Zero means the enrolment has no remark item; it is tested in period 3 below.
                If Not row("IDAlineaAverbamento") Is DBNull.Value Then lPkAverbamento = row("IDAlineaAverbamento")

                Dim Aluno As IdentAluno = dAlunos(row("IDAluno"))

                Dim Nivel = dAnos(row("IDNivel"))

                Dim AnoNaTurma = dAnos(row("IDAnoNaTurma"))

                Dim rowvalues As New List(Of String)

                rowvalues.Add(utilsGlobalService.TryGetValue(Of String)(row("NumeroOrdem"), ""))
                rowvalues.Add(utilsGlobalService.ReduzNomeEColocaPriLetraMaiuscula(Aluno.Nome))
                rowvalues.Add(Nivel.Designacao)
                rowvalues.Add(AnoNaTurma.Designacao)

                ' A non-empty reason leaves every discipline at "--"/0 and later replaces the
                ' remark column.
                Dim motivoNaoAval = ""
                If utilsGlobalService.TryGetValue(Of Boolean)(row("NaoAvaliacao"), False) Then
                    Dim mnA As New MotivoNaoSujeitoAvaliacao(utilsGlobalService.TryGetValue(Of Integer)(row("IDNaoAval"), 0))
                    motivoNaoAval = mnA.Motivo
                End If

                ' Both counters restart for each enrolment and accumulate across its disciplines.
                Dim numFaltas = 0
                Dim numFaltasDisciplinares = 0

                For Each disciplina In lDisciplinas

                    Dim notaVal = "--"
                    Dim notaVal_numerica As Integer = 0

                    If motivoNaoAval = "" Then
                        'Verifica se a matricula está activa
                        Dim chave As String = pkMatricula & "#" & disciplina.Pk_OfertaCurricular

                        Dim IDSituacao As Integer = 0
                        If dFasesMatricula.ContainsKey(chave) Then
                            IDSituacao = dFasesMatricula(chave)(0)
                        End If

                        ' Situation 5 prints "NF" and registers its legend with order 999. The
                        ' jump skips the grade lookup but still adds both cells, keeping the
                        ' column positions aligned.
                        If IDSituacao = 5 Then

                            notaVal = "NF"
                            listaNotas("NF - Não Frequenta") = 999

                            GoTo verificaoutras

                        Else

                            ' Example: enrolment 10, discipline 7, group 2 gives "Fk_Matricula =
                            ' 10 AND Fk_Disciplina = 7 AND Fk_GrupoOpcaoDisciplinar = 2". Both the
                            ' absence and grade tables are filtered with it.
                            Dim criterios As String = "Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & disciplina.Pk_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disciplina.Fk_GrupoOpcaoDisciplinar

                            If temPDA Then
                                ' Types 1 and 3 add to the disciplinary counter and type 4 to the
                                ' other counter, summed over every discipline of the enrolment.
                                numFaltasDisciplinares += dtNumFaltas.Select(criterios & " AND Fk_TipoFalta = 1").Sum(Function(x) DataRows.Try(Of Integer)(x, "Faltas", 0))
                                numFaltas += dtNumFaltas.Select(criterios & " AND Fk_TipoFalta = 4").Sum(Function(x) DataRows.Try(Of Integer)(x, "Faltas", 0))
                                numFaltasDisciplinares += dtNumFaltas.Select(criterios & " AND Fk_TipoFalta = 3").Sum(Function(x) DataRows.Try(Of Integer)(x, "Faltas", 0))

                            ElseIf numFaltas = 0 AndAlso numFaltasDisciplinares = 0 Then

                                ' Runs on the first discipline. It runs again on later ones only
                                ' while both totals are still zero, so a query that returned
                                ' counts is not repeated.
                                Dim faltas As DataTable = auxFaltas.DaNumeroDiasFaltasPrePriCiclo(pkMatricula, inicio, fim, True)
                                numFaltas = faltas.Select("FK_TipoFalta = 4").Sum(Function(x) CInt(x.Item("Faltas")))
                                numFaltasDisciplinares = faltas.Select("FK_TipoFalta = 1").Sum(Function(x) CInt(x.Item("Faltas")))
                            End If

                            ' If several rows match, each one with a grade or item overwrites
                            ' `notaVal`, so the last qualifying row decides the cell.
                            Dim rowsNota As DataRow() = dtNotas.Select(criterios)

                            For Each rowNota As DataRow In rowsNota

                                Dim lPkAlinea As Integer = rowNota.Try("Fk_Alinea", 0)

                                'Se tem nota
                                If rowNota.Try("ValorNota") <> "" Then

                                    Dim ValorNota = rowNota.Try(Of String)("ValorNota", "")
                                    Dim DescNota = rowNota.Try(Of String)("DescricaoNota", "")

                                    notaVal = ValorNota

                                    notaVal_numerica = If(rowNota.Try(Of Boolean)("PositivaNota", False), 1, 0)

                                    ' Only non-numeric grades get a legend entry, keyed "value -
                                    ' description" with `OrdemNota` as its sort position. A
                                    ' repeated key simply overwrites its order.
                                    If Not IsNumeric(ValorNota) Then
                                        listaNotas(ValorNota & " - " & DescNota) = rowNota.Try("OrdemNota", 0)
                                    End If


                                ElseIf lPkAlinea <> 0 Then
                                    Dim ValorAlinea = rowNota.Try(Of String)("ValorAlinea", "")
                                    Dim DescricaoAlinea = rowNota.Try(Of String)("DescricaoAlinea", "")

                                    notaVal = ValorAlinea

                                    notaVal_numerica = If(rowNota.Try(Of Boolean)("PositivaNota", False), 1, 0)
                                    listaLegendaAlineas.Add(ValorAlinea & " » " & DescricaoAlinea)

                                End If
                            Next

                        End If
                    End If

verificaoutras:
                    rowvalues.Add(notaVal)
                    rowvalues.Add(notaVal_numerica.ToString)
                Next

                ' A zero total is printed as "--" rather than 0.
                rowvalues.Add(If(numFaltas = 0, "--", CStr(numFaltas)))
                rowvalues.Add(If(numFaltasDisciplinares = 0, "--", CStr(numFaltasDisciplinares)))

                ' A missing situation date becomes 1900-01-01, which is earlier than any period
                ' date in the comparisons below.
                Dim DataDeSituacao As Date = row.Try(Of Date)("DataSituacao", New Date(1900, 1, 1))

                Dim Mencao As String = ""

                ' Situations 2, 3 and 4 produce a coded remark with the date, and each also
                ' registers a legend entry with order 999.
                Select Case CInt(row("IDSituacao"))
                    Case 2
                        Mencao = "AM - " & DataDeSituacao.To_ddmmyyyy_ZeroPadded
                        listaNotas("AM - Anulou Matricula") = 999
                    Case 3
                        Mencao = "TR - " & DataDeSituacao.To_ddmmyyyy_ZeroPadded
                        listaNotas("TR - Transferido") = 999
                    Case 4
                        Dim EX = "EF - " & DataDeSituacao.To_ddmmyyyy_ZeroPadded

                        'Verificar se o aluno foi excluído até ao momento de afixação das pautas intercalares
                        Select Case periodo
                            Case 1
                                Mencao = If(DataDeSituacao < lDatasPeriodo(2), EX, "")
                            Case 2
                                Mencao = If(DataDeSituacao < lDatasPeriodo(4), EX, "")
                            Case 3
                                Mencao = EX
                        End Select

                        If Not Mencao = "" Then

                            ' With `VerificaRF` set, a student younger than 18 on the situation
                            ' date gets "RF" instead of "EF". Otherwise "EF" is kept and its
                            ' legend is registered.
                            If cfg.VerificaRF Then
                                Dim idade As Integer = New TalroZo.GLOBAL_.UtilService().CalculaIdade(Aluno.Nascimento, DataDeSituacao)
                                If idade < 18 Then
                                    Mencao = "RF - " & DataDeSituacao.To_ddmmyyyy_ZeroPadded
                                    listaNotas("RF - Retido por Faltas") = 999
                                Else
                                    listaNotas("EF - Excluido por Faltas") = 999
                                End If

                            Else
                                listaNotas("EF - Excluido por Faltas") = 999
                            End If
                        End If
                End Select

                ' Only in period 3, and only when no situation remark was set, the remark comes
                ' from the enrolment's item, or else from the service lookup.
                If Trim(Mencao) = "" And periodo = 3 Then
                    If Not lPkAverbamento = 0 Then
                        Dim alA As New TabelaAvaliacaoAlinea(lPkAverbamento)
                        Mencao = alA.Valor
                        listaLegendaAlineas.Add(alA.Valor & " » " & alA.Descricao)
                    Else
                        Mencao = nlMBD.ListarMencaoByIdMatricula(pkMatricula, pkTurma)
                    End If
                End If

                ' The not-evaluated reason takes priority over any remark computed above.
                If Not motivoNaoAval = "" Then Mencao = motivoNaoAval

                rowvalues.Add(Mencao)
                rowvalues.Add(Aluno.NumeroProcesso)

                ' The array has 4 + 2×(number of disciplines) + 4 values, matching the column
                ' order exactly.
                dtSource.Rows.Add(rowvalues.ToArray)
            Next

            dtSource.AcceptChanges()


            Dim servicoUtil As New UtilService

            ' Legend keys are ordered by their stored value, so grade legends follow `OrdemNota`
            ' and the situation legends with 999 come last. The service receives this list with
            ' the table and returns the table used from here on.
            Dim averbamentosPorCalcular = (From kvp In listaNotas Order By kvp.Value Select kvp.Key).ToList
            dtSource = servicoUtil.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dtSource, "Averbamentos", pkTurma, averbamentosPorCalcular)

            ' The legend columns are added after the rows exist, so every row gets the same joined
            ' text in the loop below.
            dtSource.Columns.Add("LegendaNota", GetType(String))
            dtSource.Columns.Add("LegendaAlinea", GetType(String))

            ' The grade legend keys come from a dictionary and are already unique. `Distinct`
            ' matters for the item legend, which can receive the same text from many rows.
            Dim LegendaNota As String = String.Join("; ", averbamentosPorCalcular.Distinct)
            Dim LegendaAlinea As String = String.Join("; ", listaLegendaAlineas.Distinct)

            For Each rows As DataRow In dtSource.Rows
                rows("LegendaNota") = LegendaNota
                rows("LegendaAlinea") = LegendaAlinea
                rows.AcceptChanges()
            Next

            dtSource.AcceptChanges()

            Dim campoOrdem = "Nome"

            ' Alphabetical order wins. Otherwise `ordemProcesso` picks the process number over the
            ' order number.
            If Not ordenarAlfa Then campoOrdem = If(ordemProcesso, "NumProcesso", "NumOrdem")

            Return TalroZo.GLOBAL_.UtilService.SortDT(Of Integer)(dtSource, campoOrdem, True)

        Else

            Return dtSource

        End If
    End Function

End Class
End Namespace
