' Builds the attendance report table for one class: one row per enrolment, with a mark cell for
' each discipline, an absence count of type 1 (FI), a total absence count (FT), an annotation cell
' and shared legend text. Situations, absences in the date window, and marks and clauses are
' loaded in bulk for all enrolments first. Each row is then filtered from those tables in memory.
' Legends collected while the rows are built are joined and copied into every row only after the
' loop, so the legend columns depend on every row being processed first. The finished table is
' sorted by name, process number or class order number.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace EnsinoBasico.Impressao
Public Class EB013A_ComFaltasTotais

    ''' <summary>
    ''' Expects listaDatasPeriodo to hold at least six dates, read as start/end pairs for periods 1
    ''' to 3 (indices 0-1, 2-3 and 4-5). A periodo outside 1 to 3 leaves the end date unassigned.
    ''' The values added to each row below must follow the column order built here.
    ''' </summary>
    Public Function Listar(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal listaDisciplinas As List(Of DALDTOs.DTODisciplina), ByVal ordemProcesso As Boolean, ByVal faltasPorPeriodo As Boolean,
                                                                 ByVal anoLectivo As Integer, ByVal listaDatasPeriodo As List(Of DateTime), ByVal ordenarAlfa As Boolean, ByVal somaFDcomFI As Boolean,
                           ByVal MostrarCFNaPauta As Boolean) As DataTable
        ' Clause legends in the form "value » description". They can repeat, and duplicates are
        ' removed only when the list is joined at the end.
        Dim listaLegendas As New List(Of String)
        ' Maps legend text to a sort priority. Assigning an existing key overwrites it, so each
        ' legend appears once. Fixed status legends get 999, so they sort after mark legends,
        ' which carry their OrdemNota.
        Dim legendasLista As New Dictionary(Of String, Integer)
        Dim professorService As New ProfessorService
        Dim matriculaService As New MatriculaService
        Dim matriculaNovoLayoutService As New MatriculasNovoLayoutService
        Dim faltasService As New FaltasService
        Dim faltasServiceNovoLayout As New FaltasServiceNovoLayout

        Dim utilServicesGlobal As New TalroZo.GLOBAL_.UtilService

        Dim DataInicialPeriodo As DateTime = listaDatasPeriodo(0)
        Dim dataFinalPeriodo As Date
        ' With faltasPorPeriodo the window covers only the chosen period, so period 2 spans
        ' indices 2 to 3. Otherwise the window stays cumulative from index 0 to the period's end,
        ' so period 2 spans indices 0 to 3.
        If faltasPorPeriodo Then
            Select Case periodo
                Case 1
                    dataFinalPeriodo = listaDatasPeriodo(1)
                Case 2
                    DataInicialPeriodo = listaDatasPeriodo(2)
                    dataFinalPeriodo = listaDatasPeriodo(3)
                Case 3
                    DataInicialPeriodo = listaDatasPeriodo(4)
                    dataFinalPeriodo = listaDatasPeriodo(5)
            End Select
        Else
            Select Case periodo
                Case 1
                    dataFinalPeriodo = listaDatasPeriodo(1)
                Case 2
                    dataFinalPeriodo = listaDatasPeriodo(3)
                Case 3
                    dataFinalPeriodo = listaDatasPeriodo(5)
            End Select
        End If


        Dim turma As New Turma(pkTurma)
        Dim anoCurricular As Integer = turma.Fk_Ano

        Dim resultado As New DataTable
        resultado.Columns.Add("NumOrdem", GetType(String))
        resultado.Columns.Add("Nome", GetType(String))
        resultado.Columns.Add("Nivel", GetType(String))
        resultado.Columns.Add("Ano", GetType(String))

        ' One CF column per discipline, in list order: three disciplines give CF1, CF2 and CF3,
        ' which the discipline loop fills in the same order.
        Dim numeroDisciplinas As Integer = listaDisciplinas.Count
        For index = 1 To numeroDisciplinas
            resultado.Columns.Add("CF" & index, GetType(String))
        Next
        resultado.Columns.Add("FI", GetType(String))
        resultado.Columns.Add("FT", GetType(String))
        resultado.Columns.Add("Averbamentos", GetType(String))
        resultado.Columns.Add("NumProcesso", GetType(String))
        resultado.Columns.Add("NomeCompleto", GetType(String))
        resultado.AcceptChanges()

        ' Returns one row per enrolment in the class, with every other column grouped, the lowest
        ' situation id and the latest situation date. IDSituacao and DataSituacao drive the
        ' annotation column.
        Dim dtListaMatriculas As DataTable = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min),
                                New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                                New Aggregate(Matricula.Fk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.Fk_AlineaAverbamentoColumn, "IDAlineaAverbamento", AggregateFunction.GroupBy)).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)

        ' The distinct enrolment ids form the key set for the bulk loads below.
        Dim listaIDs As List(Of Integer) = dtListaMatriculas.Distinct(Of Integer)("PK_Matricula")

        ' Parallel lists of offer ids and discipline ids, taken from the given disciplines.
        Dim listaOfertas As New List(Of Integer)
        Dim listaDisciplinasAux As New List(Of Integer)
        For Each disciplina In listaDisciplinas
            listaOfertas.Add(disciplina.Pk_OfertaCurricular)
            listaDisciplinasAux.Add(disciplina.Pk_Disciplina)
        Next

        ' Level ids and year-in-class ids are resolved in one combined call because each row reads
        ' both from the same dictionary.
        Dim listaNomeAnoEscolar = utilServicesGlobal.DaListaNomeAnoEscolar(dtListaMatriculas.Distinct("IDAnoNaTurma").Concat(dtListaMatriculas.Distinct("IDNivel")).ToList)
        Dim listaIdentAlunos = UtilService.DaIdentAlunos(dtListaMatriculas.Distinct("IDAluno"))

        ' Keys have the form "enrolmentId#offerId", matching the key built inside the discipline
        ' loop.
        Dim situacoesMatricula As Dictionary(Of String, List(Of String)) = matriculaNovoLayoutService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(listaIDs, listaOfertas, 1)
        ' Loaded once for all enrolments and disciplines in the date window, then filtered per
        ' enrolment and discipline with DataTable.Select.
        Dim faltasPorPeriodoDTMatriculaDisciplina As DataTable = faltasServiceNovoLayout.DaListaNumeroFaltasPorPeriodo(listaIDs, DataInicialPeriodo, dataFinalPeriodo, listaDisciplinasAux, periodo, False, False)
        Dim notasAlineasDT As DataTable = matriculaNovoLayoutService.DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, listaDisciplinasAux, listaIDs, periodo)

        Dim configuracoes As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

        ' Decides whether absences are counted per discipline or per day for the whole enrolment.
        Dim PdasPorDisciplina As Boolean = (New UtilService).VerificaSePDAsPorDisciplina(pkTurma)

        'Adicionar aos alunos
        For Each dr As DataRow In dtListaMatriculas.Rows
            Dim idMatricula As Integer = dr("PK_Matricula")

            ' Zero means the enrolment has no averbamento clause. The clause is read only in
            ' period 3.
            Dim pkAverba As Integer = 0
            If (Not dr("IDAlineaAverbamento") Is DBNull.Value) Then
                pkAverba = dr("IDAlineaAverbamento")
            End If
            Dim identAluno As InovarDal.DALIDENT.IdentAluno = listaIdentAlunos(dr("IDAluno"))
            Dim nomeAnoEscolar = listaNomeAnoEscolar(dr("IDNivel"))
            Dim nomeAnoNaTurma = listaNomeAnoEscolar(dr("IDAnoNaTurma"))

            Dim itemLista As New List(Of String)
            itemLista.Add(dr("NumeroOrdem"))
            itemLista.Add(utilServicesGlobal.ReduzNomeEColocaPriLetraMaiuscula(identAluno.Nome))
            itemLista.Add(nomeAnoEscolar.Designacao)
            itemLista.Add(nomeAnoNaTurma.Designacao)

            ' A non-empty motive marks the student as not evaluated. Every discipline cell then
            ' keeps "--", no absences are counted, and the motive replaces the annotation at the
            ' end.
            Dim motivoNaoAvaliacao As String = ""
            If utilServicesGlobal.TryGetValue(Of Boolean)(dr("NaoAvaliacao"), False) Then
                Dim nsa As New MotivoNaoSujeitoAvaliacao(CInt(dr("IDNaoAval")))
                motivoNaoAvaliacao = nsa.Motivo
            End If

            ' Both totals accumulate across the discipline loop and are written once per row, as
            ' FI and FT.
            Dim somaNumeroFaltasDisciplina As Integer = 0
            Dim somaNumeroFaltasDisciplinaFJ As Integer = 0
            For Each disciplina In listaDisciplinas
                Dim nonota As String = "--"

                Dim idsituacao As Integer = 0
                Dim item = ""
                If (motivoNaoAvaliacao = "") Then
                    item = idMatricula & "#" & disciplina.Pk_OfertaCurricular
                    ' Only the first situation stored for the key is used. A missing key leaves
                    ' idsituacao at 0.
                    If (situacoesMatricula.ContainsKey(item)) Then
                        idsituacao = (situacoesMatricula(item)(0))
                    End If


                    ' Situation 5 shows "NF" and skips both absences and marks for that
                    ' discipline.
                    If idsituacao = 5 Then
                        nonota = "NF"
                        legendasLista("NF - Não Frequenta") = 999
                    Else
                        'Faltas

                        Dim queryFiltroNumeroFaltasPorPeriodo As String = "Fk_Matricula = " & idMatricula & " AND Fk_Disciplina = " & disciplina.Pk_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disciplina.Fk_GrupoOpcaoDisciplinar
                        ' The filter matches enrolment, discipline and option group, and is reused
                        ' for marks below. FI counts only type 1, while FT counts types 1 and 4,
                        ' plus type 3 when somaFDcomFI is set. For example, rows of type 1 with 2,
                        ' type 4 with 1 and type 3 with 3 give FI 2 and FT 3, or FT 6 with
                        ' somaFDcomFI.
                        If (PdasPorDisciplina) Then

                            somaNumeroFaltasDisciplinaFJ += ((From dataRowFaltasPorPeriodoDTMatriculaDisciplina As DataRow In faltasPorPeriodoDTMatriculaDisciplina.Select(queryFiltroNumeroFaltasPorPeriodo & " AND Fk_TipoFalta = 1") Select dataRowFaltasPorPeriodoDTMatriculaDisciplina.Try("Faltas", 0)).Sum())
                            somaNumeroFaltasDisciplina += ((From dataRowFaltasPorPeriodoDTMatriculaDisciplina As DataRow In faltasPorPeriodoDTMatriculaDisciplina.Select(queryFiltroNumeroFaltasPorPeriodo & " AND Fk_TipoFalta IN (1, 4" & If(somaFDcomFI, ", 3", "") & ")") Select CType(dataRowFaltasPorPeriodoDTMatriculaDisciplina("Faltas"), Integer)).Sum())
                        Else
                            ' Day-based totals cover the whole enrolment, so they are assigned
                            ' rather than added. The guard loads them at the first counted
                            ' discipline and reloads only while both totals are still zero.
                            If somaNumeroFaltasDisciplina = 0 AndAlso somaNumeroFaltasDisciplinaFJ = 0 Then
                                Dim dtFaltasMatricula As DataTable = faltasServiceNovoLayout.DaNumeroDiasFaltasPrePriCiclo(idMatricula, DataInicialPeriodo, dataFinalPeriodo, False)

                                somaNumeroFaltasDisciplina = ((From dataRowFaltasPorPeriodoDTMatriculaDisciplina As DataRow In dtFaltasMatricula.Select("FK_TipoFalta IN (1, 4" & If(somaFDcomFI, ", 3", "") & ")") Select CType(dataRowFaltasPorPeriodoDTMatriculaDisciplina("Faltas"), Integer)).Sum())
                                somaNumeroFaltasDisciplinaFJ = ((From dataRowFaltasPorPeriodoDTMatriculaDisciplina As DataRow In dtFaltasMatricula.Select("FK_TipoFalta = 1") Select CType(dataRowFaltasPorPeriodoDTMatriculaDisciplina("Faltas"), Integer)).Sum())
                            End If
                        End If

                        'Verificar Notas negativas, listar pela ordem de prioridade
                        Dim listaDataRowNotasAlineasNegativas As DataRow() = notasAlineasDT.Select(queryFiltroNumeroFaltasPorPeriodo)
                        ' Every matching row overwrites nonota, so the last row in the table's
                        ' order decides the cell.
                        For index = 0 To listaDataRowNotasAlineasNegativas.Length - 1
                            Dim drNotaNegativa As DataRow = listaDataRowNotasAlineasNegativas(index)
                            Dim pkAlinea As Integer = drNotaNegativa("Fk_Alinea")

                            ' Within a row, a mark value takes precedence over a clause. A
                            ' non-numeric mark also registers its legend, using the row's
                            ' OrdemNota as priority.
                            If (drNotaNegativa.Try("ValorNota") <> "") Then
                                Dim valorNota As String = drNotaNegativa("ValorNota")
                                Dim descricaoNota As String = drNotaNegativa("DescricaoNota")

                                nonota = valorNota
                                If Not IsNumeric(valorNota) Then
                                    legendasLista(valorNota & " - " & descricaoNota) = drNotaNegativa.Try("OrdemNota", 0)
                                End If
                            Else
                                ' A row with neither a mark nor a clause leaves the cell
                                ' unchanged.
                                If pkAlinea = 0 Then
                                    Continue For
                                End If

                                Dim valorNota As String = drNotaNegativa("ValorAlinea")
                                Dim descricaoNota As String = drNotaNegativa("DescricaoAlinea")

                                nonota = valorNota
                                listaLegendas.Add(valorNota & " » " & descricaoNota)
                            End If
                        Next
                    End If
                End If


                ' Appended for every discipline, including "--" and "NF", so the row stays aligned
                ' with the CF columns.
                itemLista.Add(nonota)
            Next

            ' FI comes before FT, matching the column order.
            itemLista.Add(somaNumeroFaltasDisciplinaFJ)
            itemLista.Add(somaNumeroFaltasDisciplina)

            ' A missing situation date falls back to 1 January 1900, which only affects the
            ' formatted text.
            Dim dataSituacao As DateTime = dr.Try("DataSituacao", New DateTime(1900, 1, 1))
            Dim semana As String = ""
            ' Situations 2 and 3 always annotate the row with their code and date.
            Select Case dr.Try("IDSituacao", 0)
                Case 2
                    semana = "AM - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                    legendasLista("AM - Anulou Matricula") = 999
                Case 3
                    semana = "TR - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                    legendasLista("TR - Transferido") = 999
                Case 4
                    Dim legendaEF As String = "EF - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                    ' EF appears only if the situation date precedes the next period's start. In
                    ' period 1, a date before listaDatasPeriodo(2) shows it, while a date on or
                    ' after that start leaves the cell blank. Period 3 always shows it.
                    Select Case periodo
                        Case 1
                            semana = If(dataSituacao < listaDatasPeriodo(2), legendaEF, "")
                        Case 2
                            semana = If(dataSituacao < listaDatasPeriodo(4), legendaEF, "")
                        Case 3
                            semana = legendaEF
                    End Select
                    If semana <> "" Then
                        ' When VerificaRF is set, a student whose age from CalculaIdade at the
                        ' situation date is under 18 is shown as RF instead of EF, with the RF
                        ' legend.
                        If (configuracoes.VerificaRF) Then
                            Dim idadeAluno As Integer = New TalroZo.GLOBAL_.UtilService().CalculaIdade(identAluno.Nascimento, dataSituacao)
                            If idadeAluno < 18 Then
                                semana = "RF - " & dataSituacao.To_ddmmyyyy_ZeroPadded()
                                legendasLista("RF - Retido por Faltas") = 999
                            Else
                                legendasLista("EF - Excluido por Faltas") = 999
                            End If
                        Else
                            legendasLista("EF - Excluido por Faltas") = 999
                        End If
                    End If
            End Select

            ' Applies only in period 3 when no situation text was set. The averbamento clause is
            ' used, with its legend, if present; otherwise the mention from
            ' ListarMencaoByIdMatricula is used.
            If Trim(semana) = "" And periodo = 3 Then
                If pkAverba <> 0 Then
                    Dim tabelaAvalAlinea As New TabelaAvaliacaoAlinea(pkAverba)
                    semana = tabelaAvalAlinea.Valor
                    listaLegendas.Add(tabelaAvalAlinea.Valor & " » " & tabelaAvalAlinea.Descricao)
                Else
                    semana = matriculaNovoLayoutService.ListarMencaoByIdMatricula(idMatricula, pkTurma)
                End If
            End If

            ' The not-evaluated motive overrides any situation or final text.
            If motivoNaoAvaliacao <> "" Then
                semana = motivoNaoAvaliacao
            End If

            itemLista.Add(semana)
            itemLista.Add(identAluno.NumeroProcesso)
            itemLista.Add(identAluno.Nome)

            ' Array position maps to column position, so each row holds 4 + n + 5 values for n
            ' disciplines.
            resultado.Rows.Add(itemLista.ToArray)
        Next

        resultado.AcceptChanges()

        Dim tmpDT As DataTable
        Dim UtilServices As New UtilService

        ' Sorted by ascending priority, so mark legends ordered by OrdemNota come before status
        ' legends at 999.
        Dim listasLegendas As List(Of String) = (From n In legendasLista.OrderBy(Function(x) x.Value) Select n.Key).ToList

        ' The list is passed in before joining, so legendaNota is built from the list as it stands
        ' after this call.
        tmpDT = UtilServices.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(resultado, "Averbamentos", pkTurma, listasLegendas)

        'Adicionar legenda guardada a todos os itens
        tmpDT.Columns.Add("LegendaNota", GetType(String))
        tmpDT.Columns.Add("LegendaAlinea", GetType(String))


        ' The same legend strings are copied into every row, so each printed row carries the full
        ' legend.
        Dim legendaNota As String = String.Join("; ", listasLegendas.Distinct)
        Dim legendaAlinea As String = String.Join("; ", listaLegendas.Distinct)

        For Each dr As DataRow In tmpDT.Rows
            dr("LegendaNota") = legendaNota
            dr("LegendaAlinea") = legendaAlinea
            dr.AcceptChanges()
        Next

        tmpDT.AcceptChanges()

        Dim result As DataTable
        Dim order As String = "Nome"
        ' Alphabetical order by short name takes precedence over the other flags. Otherwise rows
        ' are ordered by process number or by class order number.
        If Not ordenarAlfa Then
            order = If(ordemProcesso, "NumProcesso", "NumOrdem")
        End If


        result = TalroZo.GLOBAL_.UtilService.SortDT(Of Integer)(tmpDT, order, True)


        Return result
    End Function

End Class
End Namespace
