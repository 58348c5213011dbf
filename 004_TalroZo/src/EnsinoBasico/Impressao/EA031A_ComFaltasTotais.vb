' Builds the data table behind a class report for one class and period, with one row per
' enrolment. Each row holds per-discipline absence counts, a grade or alínea value and a positive
' flag, then an averbamento text and shared legends. The period dates are taken from
' lDatasPeriodo, which is read at indices 0 to 5 as start/end pairs. Enrolments are fetched once,
' grouped in SQL, and students, discipline situations, absences and grades are loaded in bulk and
' then filtered per row with DataTable.Select. Legend entries gathered across all rows are written
' into every row afterwards, before zero counts are blanked and the table is sorted.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports SubSonic
Namespace EnsinoBasico.Impressao
Public Class EA031A_ComFaltasTotais

    ''' <summary>
    ''' Returns rows in the column order built below; lDisciplinas fixes both the number and the
    ''' order of the per-discipline column groups.
    ''' </summary>
    Public Function Listar(pkTurma As Integer, periodo As Integer, lDisciplinas As IEnumerable(Of DTODisciplinasTurma),
                           ordemProcesso As Boolean, faltasPorPeriodo As Boolean, anoLectivo As Integer,
                           lDatasPeriodo As List(Of DateTime), ordenarAlfa As Boolean, dadosTrancados As Boolean, nomeAbreviado As Boolean, preencherAverbamentos As Boolean) As DataTable
        Dim _UtilServices As New GLOBAL_.UtilService()
        Dim _MatriculasServices As New MatriculasNovoLayoutService
        Dim _FaltasServices As New FaltasServiceNovoLayout
        Dim _UtilServices_ As New UtilService
        Dim _MatriculaService As New MatriculaService
        Dim lAlineas As New List(Of String)
        Dim hashLegenda As New Dictionary(Of String, Integer)
        Dim lSituacoes As New List(Of Integer)

        ' Picks the date range: with faltasPorPeriodo only the chosen period is covered, otherwise
        ' the range runs from lDatasPeriodo(0) to the period's end. For example, periodo 2 gives
        ' (2)..(3) per period or (0)..(3) cumulatively. A periodo outside 1 to 3 leaves dataFim at
        ' its default value.
        Dim dataInicio As DateTime = lDatasPeriodo(0)
        Dim dataFim As DateTime

        If (faltasPorPeriodo) Then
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

        Dim finalTb As New DataTable
        finalTb.Columns.Add("Num_Matricula", GetType(String))
        finalTb.Columns.Add("Nome", GetType(String))

        ' Adds four columns per discipline, numbered from 1. rows are later added from a
        ' positional array, so the values per discipline must be pushed in this same FI, FT, NV,
        ' Positiva order.
        For i As Integer = 1 To lDisciplinas.Count
            finalTb.Columns.Add("FI" & i, GetType(String))
            finalTb.Columns.Add("FT" & i, GetType(String))
            finalTb.Columns.Add("NV" & i, GetType(String))
            finalTb.Columns.Add("Positiva" & i, GetType(Integer))
        Next

        finalTb.Columns.Add("Averbamentos", GetType(String))
        finalTb.Columns.Add("Num_Processo", GetType(String))
        finalTb.Columns.Add("Alineas", GetType(String))
        finalTb.Columns.Add("LegendaNotas", GetType(String))
        finalTb.Columns.Add("NomeCompleto", GetType(String))
        finalTb.AcceptChanges()

        ' Groups by enrolment so each enrolment yields one row, taking the lowest situation id and
        ' the latest situation date. HAVING then keeps only rows for this class whose enrolment
        ' date is on or before @dataTermo.
        Dim sqlMatriculas = DB.Select(
                Matricula.Pk_MatriculaColumn.Group("PK_Matricula"),
                Matricula.Fk_AlunoColumn.Group("IDAluno"),
                Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdem"),
                Matricula.Fk_SituacaoDaMatriculaColumn.Min("IDSituacao"),
                Matricula.DataSituacaoDaMatriculaColumn.Max("DataSituacao"),
                Matricula.Fk_TurmaColumn.Group(""),
                Matricula.Fk_NivelColumn.Group("IDNivel"),
                Matricula.Fk_AnoNaTurmaColumn.Group("IDAnoNaTurma"),
                Matricula.NaoSujeitoAvaliacaoColumn.Group("NaoAvaliacao"),
                Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn.Group("IDNaoAval"),
                Matricula.Fk_AlineaAverbamentoColumn.Group("IDAlineaAverbamento"),
                Matricula.DataMatriculaColumn.Group(""),
                Matricula.AlunoPIEFColumn.Group("PIEF"),
                Matricula.DataConclusaoPIEFColumn.Group("DataConclusaoPIEF")).From(Matricula.Schema).BuildSqlStatement() & " HAVING " & Matricula.Columns.Fk_Turma & " = @pkTurma AND " & _UtilServices.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo")

        ' dataFim is truncated to its date so the time of day does not affect the enrolment-date
        ' cutoff.
        Dim dt As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlMatriculas, Parameter(Of DateTime)("dataTermo", dataFim.Date), Parameter(Of Integer)("pkTurma", pkTurma))

        ' The distinct enrolment keys drive every bulk lookup below, so absences and grades are
        ' fetched for all rows in one call each.
        Dim lMatriculas As List(Of Integer) = Extensions.Data.DataTables.Distinct(dt, "PK_Matricula")

        Dim disciplinas As IEnumerable(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina)
        Dim _ofertasCurriculares As IEnumerable(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular)
        Dim lAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(Extensions.Data.DataTables.Distinct(dt, "IDAluno"))
        ' Keys have the form "matricula#oferta", matching the key built per discipline inside the
        ' loop; only the first listed situation is read.
        Dim dicSituacoes As Dictionary(Of String, List(Of String)) = _MatriculasServices.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, _ofertasCurriculares, 1)
        ' The absence rows cover the same dataInicio..dataFim range chosen above and are filtered
        ' per enrolment and discipline later.
        Dim tabelaFaltas As DataTable = _FaltasServices.DaListaNumeroFaltasPorPeriodo(CType(lMatriculas, IEnumerable(Of Integer)), dataInicio, dataFim, disciplinas, periodo, False, False)

        Dim Notas As DataTable = _MatriculasServices.DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, disciplinas, lMatriculas, periodo)

        Dim _situacoesMatricula As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = UtilService.HashSituacao(Extensions.Data.DataTables.Distinct(dt, "IDSituacao"))
        'idAluno, nome
        Dim _nomesAlunos As Dictionary(Of Integer, String)
        ' Names are either full or shortened by a helper that works on the whole student set, so
        ' abbreviations are chosen across the class rather than per student.
        If (Not nomeAbreviado) Then
            _nomesAlunos = lAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome)
        Else
            _nomesAlunos = _UtilServices.ReduzNomesMantendoDiferencasEntreEles(lAlunos)
        End If

        ' Placeholder used wherever a cell would be blank or zero: "--" when dadosTrancados is
        ' set, otherwise an empty string.
        Dim dadosTrancadosString = If(dadosTrancados, "--", "")
        For Each row As DataRow In dt.Rows

            'Bloco IF para os alunos PIEF, deverá abortar a montagem da linha do aluno caso este esteja no período 1 ou 2 nas turmas de 1º ciclo
            Dim _pief As Boolean = Extensions.Data.DataRows.Try(Of Boolean)(row, "PIEF", False)
            Dim _dataConclusaoPIEF As DateTime = Extensions.Data.DataRows.Try(Of DateTime)(row, "DataConclusaoPIEF", New DateTime(1900, 1, 1))
            ' The PIEF check always receives lDatasPeriodo(2) and (4), whatever the period; rows
            ' it rejects never reach the table or the legends.
            Dim verificationPIEF As Boolean = _MatriculaService.VerificaSeAlunoPIEFDeveAparecerNaPauta(_pief, _dataConclusaoPIEF, periodo, lDatasPeriodo(2), lDatasPeriodo(4))
            If (Not verificationPIEF) Then
                Continue For
            End If

            'Para poder reaproveitar os resultados das duas situações que fecham a matricula mas devem corresponder a PosST 
            '(dependendo do periodo) sem ter de fazer um método de situação final das matrículas diferente
            Dim dataSituacao As DateTime = Extensions.Data.DataRows.Try(Of DateTime)(row, "DataSituacao", New DateTime(1900, 1, 1))
            ' A missing situation id becomes 0, and a missing date becomes 1900-01-01.
            Dim situacao As Integer = Extensions.Data.DataRows.Try(row, "IDSituacao", 0)

            ' Enrolments with situation 11 are dropped when the situation date falls before the
            ' end of the chosen period (index 1, 3 or 5). For example, periodo 2 with a date
            ' before lDatasPeriodo(3) is skipped.
            If situacao = 11 Then
                'Abandonado não posst
                Select Case periodo
                    Case 1
                        If DateTime.Compare(dataSituacao.Date, lDatasPeriodo(1).Date) < 0 Then
                            Continue For
                        End If
                    Case 2
                        If DateTime.Compare(dataSituacao.Date, lDatasPeriodo(3).Date) < 0 Then
                            Continue For
                        End If
                    Case 3
                        If DateTime.Compare(dataSituacao.Date, lDatasPeriodo(5).Date) < 0 Then
                            Continue For
                        End If
                End Select
            End If

            Dim matParaVerificarIntercalar As Integer = CType(row("PK_Matricula"), Integer)
            Dim idAlineaTranferencia = Extensions.Data.DataRows.Try(row, "IDAlineaAverbamento", 0)
            ' Grades and alíneas are only filled for a discipline when this list contains the
            ' requested period.
            Dim PeriodosCobertos As List(Of Integer) = _MatriculaService.Get_PeriodosQueDataMatriculaAbrange(matParaVerificarIntercalar)

            Dim aluno As DALIDENT.IdentAluno = lAlunos(row("IDAluno"))
            Dim rowFind As New List(Of String)

            ' "0" comes from the default or from the stored value, and in both cases it is shown
            ' as the placeholder. With ordemProcesso the process number replaces the order number
            ' instead.
            Dim numeroMatricula As String = Extensions.Data.DataRows.Try(Of String)(row, "NumeroOrdem", "0")
            If ordemProcesso Then
                numeroMatricula = aluno.NumeroProcesso
            End If
            rowFind.Add(If(numeroMatricula = "0", dadosTrancadosString, numeroMatricula))
            rowFind.Add(_nomesAlunos(aluno.Pk_IdentAluno))

            Dim NaoAvaliacao As String = ""
            ' A non-empty motivo later overrides every discipline value and the averbamento for
            ' this student.
            If ((_UtilServices.TryGetValue(Of Boolean)(row("NaoAvaliacao"), False))) Then
                Dim motivo As New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(Extensions.Data.DataRows.Try(row, "IDNaoAval", 0))
                NaoAvaliacao = motivo.Motivo
            End If

            'Vai buscar disciplinas
            For Each d As DTODisciplinasTurma In lDisciplinas

                Dim valor As String = dadosTrancadosString
                Dim faltasInje As Integer = 0
                Dim faltasTot As Integer = 0
                Dim idSituacaoOfertaCurricualar As Integer = 0
                ' -1 marks "no grade found", so Positiva stays -1 unless a grade row sets it to 1
                ' or 0.
                Dim tempPositiva As Integer = -1
                Dim temp As String = matParaVerificarIntercalar & "#" & d.FK_OfertaCurricular
                If (dicSituacoes.ContainsKey(temp)) Then
                    idSituacaoOfertaCurricualar = dicSituacoes(temp)(0)
                End If
                ' Situation 5 on the discipline's curricular offer shows "NF" and skips absences
                ' and grades. Its legend weight of 999 sorts it after entries weighted by
                ' OrdemNota.
                If (idSituacaoOfertaCurricualar = 5) Then
                    valor = "NF"
                    lSituacoes.Add(5)
                    hashLegenda("NF » Não Frequenta") = 999

                Else
                    ' The same filter is used on both the absence and grade tables, so both need
                    ' Fk_Matricula, Fk_Disciplina and Fk_GrupoOpcaoDisciplinar columns.
                    Dim whereExp As String = "Fk_Matricula = " & matParaVerificarIntercalar & " AND Fk_Disciplina = " & d.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & d.FK_GrupoOpcaoDisciplinar

                    For Each rowf As DataRow In tabelaFaltas.Select(whereExp)
                        Dim faltas_i As Integer = Extensions.Data.DataRows.Try(rowf, "Faltas", 0)
                        Dim tipoFalta As Integer = Extensions.Data.DataRows.Try(rowf, "Fk_TipoFalta", 0)
                        ' Types 1 and 3 count toward both FI and FT, type 4 only toward FT, and
                        ' other types are ignored. For example, rows (type 1, 2) and (type 4, 3)
                        ' give FI = 2 and FT = 5.
                        Select Case tipoFalta
                            Case 1
                                faltasInje += faltas_i
                                faltasTot += faltas_i
                            Case 3
                                faltasInje += faltas_i
                                faltasTot += faltas_i
                            Case 4
                                faltasTot += faltas_i
                        End Select
                    Next
                    'Alíneas usadas neste período
                    If (PeriodosCobertos.Contains(periodo)) Then
                        ' When several grade rows match, the last one processed sets valor. Within
                        ' a row a non-empty ValorNota wins over an alínea.
                        For Each rowNota As DataRow In Notas.Select(whereExp)
                            Dim idAlinea As Integer = Extensions.Data.DataRows.Try(rowNota, "Fk_Alinea", 0)
                            If (Extensions.Data.DataRows.Try(rowNota, "ValorNota") <> "") Then
                                Dim valorNota As String = Extensions.Data.DataRows.Try(Of String)(rowNota, "ValorNota", "")
                                Dim descNota As String = Extensions.Data.DataRows.Try(Of String)(rowNota, "DescricaoNota", "")
                                valor = valorNota
                                tempPositiva = If(Extensions.Data.DataRows.Try(Of Boolean)(rowNota, "PositivaNota", False), 1, 0)

                                ' Only non-numeric grades enter the legend, sorted by OrdemNota; a
                                ' repeated key overwrites its earlier weight.
                                If (Not IsNumeric(valorNota)) Then
                                    hashLegenda(valorNota & " » " & descNota) = Extensions.Data.DataRows.Try(rowNota, "OrdemNota", 0)
                                End If
                            ElseIf (Not idAlinea = 0) Then
                                Dim valorAlinea As String = Extensions.Data.DataRows.Try(Of String)(rowNota, "ValorAlinea", "")
                                Dim descAlinea As String = Extensions.Data.DataRows.Try(Of String)(rowNota, "DescricaoAlinea", "")
                                valor = valorAlinea
                                lAlineas.Add(valorAlinea & " » " & descAlinea)

                            End If
                        Next
                    End If

                End If
                If (NaoAvaliacao <> "") Then
                    valor = dadosTrancadosString
                End If
                ' The counts are added as text, and the final pass converts them back with CInt to
                ' blank out zeros.
                rowFind.Add(faltasInje)
                rowFind.Add(faltasTot)
                rowFind.Add(valor)
                rowFind.Add(tempPositiva)
            Next

            'Averbamentos
            Dim ave As String = ""
            ' The dictionary was built from the distinct IDSituacao values of the same query, so
            ' every row's situation is present.
            Dim numSituacao As DALMISI.SituacaoMatricula = _situacoesMatricula.Item(situacao)

            'Resgatar as Averbamentos
            If (Not (situacao = 1 OrElse situacao = 6 OrElse situacao = 4) AndAlso _UtilServices.EData(dataSituacao) AndAlso dataSituacao <= dataFim) Then
                ave = numSituacao.Abreviatura & " - " & Extensions.Dates.To_ddmmyyyy_ZeroPadded(dataSituacao)

            ElseIf (situacao = 4) Then
                Dim abrev As String = numSituacao.Abreviatura & " - " & Extensions.Dates.To_ddmmyyyy_ZeroPadded(dataSituacao)
                Select Case periodo
                    Case 1
                        ave = If(dataSituacao < lDatasPeriodo(2), abrev, "")
                    Case 2
                        ave = If(dataSituacao < lDatasPeriodo(4), abrev, "")
                    Case 3
                        ave = If(dataSituacao < lDatasPeriodo(5), abrev, "")
                End Select
            End If
            ' The legend check for situation 4 uses the same later boundaries as its averbamento
            ' above, and all other situations use dataFim.
            Dim localDataFim As DateTime = dataFim
            If situacao = 4 Then
                Select Case periodo
                    Case 1
                        localDataFim = lDatasPeriodo(2)
                    Case 2
                        localDataFim = lDatasPeriodo(4)
                    Case 3
                        localDataFim = lDatasPeriodo(5)
                End Select
            End If
            ' Each situation that is not in the matriculated set and falls in range adds one
            ' legend entry, weighted 999, and lSituacoes prevents duplicates.
            If (Not _UtilServices.GetSituacoesMatriculado().Contains(situacao) AndAlso _UtilServices.EData(dataSituacao) AndAlso dataSituacao <= localDataFim) Then
                If (Not lSituacoes.Contains(situacao)) Then
                    lSituacoes.Add(situacao)
                    hashLegenda(numSituacao.Abreviatura & " » " & numSituacao.Descricao) = 999
                End If
            End If

            ' When no averbamento was set, in period 3 or for PIEF enrolments, the transfer alínea
            ' is used if present, otherwise the enrolment's mention.
            If (Trim(ave) = "" AndAlso (periodo = 3 OrElse _MatriculasServices.CheckAlunoPIEF(matParaVerificarIntercalar))) Then
                If (idAlineaTranferencia <> 0) Then
                    Dim alin As New DALENSINOBASICO.TabelaAvaliacaoAlinea(idAlineaTranferencia)
                    ave = alin.Valor
                    lAlineas.Add(alin.Valor & " » " & alin.Descricao)
                Else
                    ave = _MatriculasServices.ListarMencaoByIdMatricula(matParaVerificarIntercalar, pkTurma)
                End If
            End If

            If (NaoAvaliacao <> "") Then
                ave = NaoAvaliacao
            End If
            ' These last five values fill Averbamentos, Num_Processo, Alineas, LegendaNotas and
            ' NomeCompleto. The two empty ones are filled after all rows exist.
            rowFind.Add(ave)
            rowFind.Add(aluno.NumeroProcesso)
            rowFind.Add("")
            rowFind.Add("")
            rowFind.Add(aluno.Nome)

            finalTb.Rows.Add(rowFind.ToArray())

        Next
        finalTb.AcceptChanges()

        ' Legend entries sort by weight, so grade descriptions ordered by OrdemNota come before
        ' the 999-weighted situation and NF entries.
        Dim arrayLegenda As List(Of String) = hashLegenda.OrderBy(Function(x) x.Value).Select(Function(x) x.Key).ToList()

        ' The helper receives the whole table and the ordered legend, and its returned table
        ' replaces finalTb.
        finalTb = _UtilServices_.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(finalTb, "Averbamentos", pkTurma, arrayLegenda)

        Dim legenda As String = String.Join("; ", lAlineas.Distinct())
        Dim legendaNotas = String.Join("; ", arrayLegenda.Distinct())

        ' Every row receives the same legend strings, built from all students.
        For Each row As DataRow In finalTb.Rows
            row("Alineas") = legenda
            row("LegendaNotas") = legendaNotas
            'FI / FT , 0
            For i As Integer = 1 To lDisciplinas.Count
                ' Zero FI and FT counts are replaced by the placeholder only now, after the helper
                ' has run.
                If (CInt(row("FI" & i)) = 0) Then
                    row("FI" & i) = dadosTrancadosString
                End If
                If (CInt(row("FT" & i)) = 0) Then
                    row("FT" & i) = dadosTrancadosString
                End If
            Next
            row.AcceptChanges()
        Next

        ' Alphabetical order sorts by full name; otherwise by process number or order number,
        ' matching what ordemProcesso put in Num_Matricula.
        Dim ordemColuna As String = "NomeCompleto"
        If (Not ordenarAlfa) Then
            ordemColuna = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        End If


        ' Averbamentos is cleared only after the helper above has processed that column.
        If (Not preencherAverbamentos) Then
            For Each row As DataRow In finalTb.Rows
                row("Averbamentos") = ""
                row.AcceptChanges()
            Next
        End If
        ' The table is returned through SortDT on the chosen column.
        Return GLOBAL_.UtilService.SortDT(Of Integer)(finalTb, ordemColuna, True)

    End Function

End Class
End Namespace
