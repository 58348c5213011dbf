' Builds a class attendance and grades sheet as a DataTable, with one row per enrolment of a turma
' and five cells per discipline: unjustified absences, total absences, grade, positive flag and
' alinea. Listar first works out a date window from lDatasPeriodo and loads the turma's
' enrolments. It then bulk-loads student identities, situations, absences and grades for all of
' them, and fills each row discipline by discipline in lDisciplinas order. Two accumulators,
' lDescSit and lAlineas, gather legend text across the whole class and are written into every row
' at the end. Finally, zero absence counts are replaced, averbamentos are optionally blanked and
' the table is sorted.
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Impressao
Public Class EA031_ComFaltasTotais

    ''' <summary>
    ''' lDatasPeriodo must hold at least six dates, read as start/end pairs for periods 1 to 3 at
    ''' indexes (0,1), (2,3) and (4,5). Periods outside 1..3 leave dataFim at the default Date
    ''' value. Discipline columns are numbered from 1 in the order of lDisciplinas.
    ''' </summary>
    Public Function Listar(ByVal pkTurma As Integer, periodo As Integer, ByVal lDisciplinas As IEnumerable(Of TalroZo.DALDTOs.DTODisciplinasTurma), ordemProcesso As Boolean, faltasPorPeriodo As Boolean, anoLectivo As Integer, ByVal lDatasPeriodo As List(Of Date), ordenarAlfa As Boolean, _
                           dadosTrancados As Boolean, acores As Boolean, notasEAlineas As Boolean, nomeAbreviado As Boolean, preencherAverbamentos As Boolean) As DataTable


        Dim util As New GLOBAL_.UtilService
        Dim serviceMat As New MatriculasNovoLayoutService
        Dim serviceFaltas As New FaltasServiceNovoLayout
        Dim servicoUtil As New UtilService
        Dim servicoMatricula As New MatriculaService
        Dim exameService As New ExamesService

        Dim lAlineas As New List(Of String)

        ' Legend text mapped to a sort order. Keys are unique, so repeated assignments overwrite;
        ' 999 pushes situation-type entries after grade entries when sorted at the end.
        Dim lDescSit As New Dictionary(Of String, Integer)
        ' Situation codes already placed in the legend, so each enrolment situation is described
        ' only once.
        Dim lSitCodigoContemDisciplinasSemNota As New List(Of Integer)


        ' The start defaults to the first date, the start of period 1, so cumulative counting
        ' begins at the year start.
        Dim dataInicio As Date = lDatasPeriodo(0)
        Dim dataFim As Date

        ' When true, absences are counted only inside the chosen period; otherwise they run from
        ' the year start to the period end. Example: periodo 2 gives lDatasPeriodo(2)..(3) when
        ' true and lDatasPeriodo(0)..(3) when false.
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
        '*************************************************************************************************************
        Dim rptTable As New DataTable
        ' Column order matters because each row is added positionally from lLinha: 2 leading
        ' columns, 5 per discipline, then 5 trailing ones. With 3 disciplines that gives 2+15+5 =
        ' 22 cells.
        rptTable.Columns.Add("Num_Matricula", GetType(String))
        rptTable.Columns.Add("Nome", GetType(String))
        For i As Integer = 1 To lDisciplinas.Count
            rptTable.Columns.Add("FI" & i, GetType(String))
            rptTable.Columns.Add("FT" & i, GetType(String))
            rptTable.Columns.Add("NV" & i, GetType(String))
            ' Holds -1 when no grade was found, 1 for a positive grade and 0 otherwise.
            rptTable.Columns.Add("Positiva" & i, GetType(Integer))
            rptTable.Columns.Add("AL" & i, GetType(String))
        Next
        rptTable.Columns.Add("Averbamentos", GetType(String))
        rptTable.Columns.Add("Num_Processo", GetType(String))
        rptTable.Columns.Add("Alineas", GetType(String))
        rptTable.Columns.Add("LegendaNotas", GetType(String))
        rptTable.Columns.Add("NomeCompleto", GetType(String))

        rptTable.AcceptChanges()

        ' Groups by enrolment and its attributes, keeping the lowest situation id and the latest
        ' situation date. Only enrolments in this turma dated on or before dataFim are included,
        ' so students enrolled after the period end are left out.
        Dim dtMatriculas As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select(New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn, AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy), _
                                                   New Aggregate(GalmelioDal.DALENSINOBASICO.Matricula.Fk_AlineaAverbamentoColumn, "IDAlineaAverbamento", AggregateFunction.GroupBy), _
                                                   SubsonicExtensions.Group(GalmelioDal.DALENSINOBASICO.Matricula.AlunoPIEFColumn, "PIEF"), _
                                                   SubsonicExtensions.Group(GalmelioDal.DALENSINOBASICO.Matricula.DataConclusaoPIEFColumn, "DataConclusaoPIEF") _
                                                 ).From(GalmelioDal.DALENSINOBASICO.Matricula.Schema) _
                                                  .Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                                  .And(GalmelioDal.DALENSINOBASICO.Matricula.Columns.DataMatricula).IsLessThanOrEqualTo(dataFim) _
                                                  .ExecuteDataSet().Tables(0)

        ' These distinct key lists feed the bulk loaders below, so each table is queried once
        ' rather than per student.
        Dim lPkMatriculas As List(Of Integer) = DataTables.Distinct(dtMatriculas, "PK_Matricula")

        Dim lPkDisciplinas As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList
        Dim lPkOfertas As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList

        Dim dtAlunos As Dictionary(Of Integer, GalmelioDal.DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(DataTables.Distinct(dtMatriculas, "IDAluno"))
        ' Keys have the form "pkMatricula#FK_OfertaCurricular", matching the key built inside the
        ' discipline loop; only the first code in each list is read.
        Dim hashSituacoes As Dictionary(Of String, List(Of String)) = serviceMat.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lPkMatriculas, lPkOfertas, 1)

        ' Absences are limited to the dataInicio..dataFim window chosen above.
        Dim dtFaltas As DataTable = serviceFaltas.DaListaNumeroFaltasPorPeriodo(lPkMatriculas, dataInicio, dataFim, lPkDisciplinas, periodo, False, False)

        Dim dtNotas As DataTable = serviceMat.DaListaNotasEAlineasPorMatriculasEDisciplinas(lPkDisciplinas, lPkMatriculas, periodo)

        Dim hashSituacao As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula) = UtilService.HashSituacao(DataTables.Distinct(dtMatriculas, "IDSituacao"))

        ' Loaded for school key 1; it is read only for the VerificaRF switch.
        Dim config As New GalmelioDal.DALENSINOBASICO.Configuracao(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        Dim hashNomesAluno As Dictionary(Of Integer, String)

        ' Abbreviated names come from a helper that keeps names distinguishable; full names always
        ' go to NomeCompleto regardless.
        If nomeAbreviado = False Then
            hashNomesAluno = dtAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome)
        Else
            hashNomesAluno = util.ReduzNomesMantendoDiferencasEntreEles(dtAlunos)
        End If

        Dim idNivelEnsino = New TurmaService().DaIDNivelEnsinoPelaTurma(pkTurma)

        ' Placeholder used for every empty cell: "--" when dadosTrancados is set, otherwise an
        ' empty string.
        Dim dadosCancelados As String = If(dadosTrancados, "--", "")


        For Each r As DataRow In dtMatriculas.Rows

            ' The PIEF service decides visibility from the flag, the conclusion date and the
            ' starts of periods 2 and 4. Missing values default to False and 1900-01-01.
            If servicoMatricula.VerificaSeAlunoPIEFDeveAparecerNaPauta(DataRows.Try(Of Boolean)(r, "PIEF", False), DataRows.Try(Of Date)(r, "DataConclusaoPIEF", New Date(1900, 1, 1)), periodo, lDatasPeriodo(2), lDatasPeriodo(4)) = False Then
                Continue For
            End If

            ' A missing situation date becomes 1900-01-01, which the EData checks below treat
            ' separately from real dates.
            Dim dataSituacao As Date = DataRows.Try(Of Date)(r, "DataSituacao", New Date(1900, 1, 1))
            Dim idSituacao As Integer = DataRows.Try(r, "IDSituacao", 0)

            ' Enrolments with situation 11 are dropped when the situation date falls strictly
            ' before the end of the chosen period; a date on or after that end keeps the row.
            If idSituacao = 11 Then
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


            Dim pkMatricula As Integer = r("PK_Matricula")
            Dim idAlineaAverbamento As Integer = 0

            ' 0 means no averbamento alinea; it is tested again when the final situation column is
            ' filled.
            If Not r("IDAlineaAverbamento") Is DBNull.Value Then idAlineaAverbamento = r("IDAlineaAverbamento")

            ' Grades and alineas are shown only when this list contains the chosen period.
            Dim lPeriodosQueDataMatriculaAbrange As List(Of Integer) = servicoMatricula.Get_PeriodosQueDataMatriculaAbrange(pkMatricula)

            Dim aluno As GalmelioDal.DALIDENT.IdentAluno = dtAlunos(r("IDAluno"))
            Dim lLinha As New List(Of String)

            ' A null order number becomes "0", which is later written as the placeholder. With
            ' ordemProcesso set, the process number is used instead.
            Dim numeroOrdem As String = util.TryGetValue(Of String)(r("NumeroOrdem"), "0")

            If ordemProcesso Then numeroOrdem = aluno.NumeroProcesso

            lLinha.Add(If(numeroOrdem = "0", dadosCancelados, numeroOrdem))
            lLinha.Add(hashNomesAluno(aluno.Pk_IdentAluno))

            Dim situacao As String = ""
            ' Students not subject to evaluation get the motive text, which later blanks each
            ' grade cell and replaces the situation column.
            If util.TryGetValue(Of Boolean)(r("NaoAvaliacao"), False) Then
                Dim motivo = New GalmelioDal.DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(DataRows.Try(r, "IDNaoAval", 0))
                situacao = motivo.Motivo
            End If


#Region "Ciclo de Disciplinas"

            ' Each pass appends exactly five values in the same order as the FI/FT/NV/Positiva/AL
            ' columns.
            For Each drDisciplinas In lDisciplinas

                Dim stFI As String = dadosCancelados
                Dim numFaltasInjustificadas As Integer = 0
                Dim numFaltasTotais As Integer = 0
                Dim codigoSituacaoNaOfertaCurricular As Integer = 0
                Dim stAlinea As String = dadosCancelados
                Dim positiva As Integer = -1

                Dim key As String = pkMatricula & "#" & drDisciplinas.FK_OfertaCurricular

                ' A missing key leaves code 0, which takes the normal absences-and-grades path.
                If hashSituacoes.ContainsKey(key) Then codigoSituacaoNaOfertaCurricular = hashSituacoes(key)(0)

                ' Code 5 shows "NF" in the grade cell and adds a fixed legend entry. Absences and
                ' grades are not read, so both counts stay 0 and later become the placeholder.
                If codigoSituacaoNaOfertaCurricular = 5 Then
                    stFI = "NF"
                    lSitCodigoContemDisciplinasSemNota.Add(5)
                    lDescSit("NF » Não Frequenta") = 999
                Else

                    ' DataTable.Select filter shared by the absence and grade lookups; it also
                    ' matches the discipline's option group.
                    Dim wr As String = "Fk_Matricula = " & pkMatricula & _
                                        " AND Fk_Disciplina = " & drDisciplinas.PK_Disciplina & _
                                        " AND Fk_GrupoOpcaoDisciplinar = " & drDisciplinas.FK_GrupoOpcaoDisciplinar

                    'Utilizado para calcular o numero de faltas injustificadas
                    Dim faltas As DataRow() = dtFaltas.Select(wr)

                    For Each f As DataRow In faltas
                        Dim nf As Integer = DataRows.Try(f, "Faltas", 0)

                        ' Types 1 and 3 add to both counts, type 4 only to the total, and other
                        ' types are ignored. Example: 2 of type 1, 1 of type 3 and 4 of type 4
                        ' give FI 3 and FT 7.
                        Select Case DataRows.Try(f, "Fk_TipoFalta", 0)
                            Case 1 'Injustificadas
                                numFaltasInjustificadas += nf
                                numFaltasTotais += nf
                            Case 3 'Equiparadas a presenca
                                numFaltasInjustificadas += nf
                                numFaltasTotais += nf
                            Case 4 'Incluidas nas Previstas
                                numFaltasTotais += nf
                        End Select
                    Next

                    'apresentar apenas as notas e alineas do periodo
                    If lPeriodosQueDataMatriculaAbrange.Contains(periodo) Then

                        Dim notas As DataRow() = dtNotas.Select(wr)

                        ' When several grade rows match, later rows overwrite stFI and positiva,
                        ' so the last one wins.
                        For Each r2 As DataRow In notas
                            Dim vn As String = DataRows.Try(r2, "ValorNota")
                            Dim fka As Integer = DataRows.Try(r2, "Fk_Alinea", 0)

                            If vn <> "" Then

                                Dim valor As String = DataRows.Try(Of String)(r2, "ValorNota", "")
                                Dim descricao As String = DataRows.Try(Of String)(r2, "DescricaoNota", "")
                                stFI = valor
                                positiva = If(DataRows.Try(Of Boolean)(r2, "NotaPositiva", False), 1, 0)
                                ' Non-numeric grades get a legend entry ordered by their
                                ' OrdemNota, placing them ahead of the 999 situation entries.
                                If Not IsNumeric(valor) Then
                                    lDescSit(valor & " » " & descricao) = DataRows.Try(r2, "OrdemNota", 0)
                                End If

                            End If

                            ' With notasEAlineas the alinea goes to its own column; otherwise it
                            ' fills the grade cell only when this row has no grade value. Every
                            ' alinea found is added to the class legend.
                            If fka > 0 Then
                                Dim vnAl As String = DataRows.Try(r2, "ValorAlinea")
                                Dim dNAl As String = DataRows.Try(r2, "DescricaoAlinea")

                                If notasEAlineas Then
                                    stAlinea = vnAl
                                Else
                                    If vn = "" Then stFI = vnAl
                                End If

                                lAlineas.Add(vnAl & " » " & dNAl)
                            End If
                        Next

                    End If
                End If

                ' Only the grade cell is blanked; absence counts are kept for students not subject
                ' to evaluation.
                If situacao <> "" Then
                    stFI = dadosCancelados
                End If

                ' The integers are stored as text in the string list; the table converts Positiva
                ' back to Integer when the row is added.
                lLinha.Add(numFaltasInjustificadas)
                lLinha.Add(numFaltasTotais)
                lLinha.Add(stFI)
                lLinha.Add(positiva)
                lLinha.Add(stAlinea)

            Next

#End Region

            '****************************************************************************************************

            '*** Situação da matricula

            Dim stSitMat As String = ""
            ' idSituacao falls back to 0 when null, so this lookup relies on a situation entry for
            ' every value met.
            Dim sit As GalmelioDal.DALMISI.SituacaoMatricula = hashSituacao(idSituacao)

            ' For the listed codes no generic text is built. For all others, the abbreviation and
            ' date appear when the date is real and not after dataFim.
            Select Case idSituacao
                Case 1, 6, 4 'Transferido,Anulada, Emigrado
                Case Else
                    If util.EData(dataSituacao) Then
                        If dataSituacao <= dataFim Then
                            stSitMat = sit.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded()
                        End If
                    End If
            End Select

            ' The emigration entry shows only if it happened before the next period starts, or
            ' before the end of period 3. Example: in period 1 the date must be earlier than
            ' lDatasPeriodo(2).
            If idSituacao = 4 Then ' Se Emigrado verificar se deve aparecer EF ou RF
                Dim stT As String = sit.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded()
                Select Case periodo
                    Case 1 : stSitMat = If(dataSituacao < lDatasPeriodo(2), stT, "")
                    Case 2 : stSitMat = If(dataSituacao < lDatasPeriodo(4), stT, "")
                    Case 3 : stSitMat = If(dataSituacao < lDatasPeriodo(5), stT, "")
                End Select

                If stSitMat <> "" Then
                    ' When the configuration asks for it and the student was under 18 on the
                    ' situation date, the text becomes "RF" with the same date, plus a legend
                    ' entry.
                    If config.VerificaRF Then
                        Dim nIdade As Integer = New GLOBAL_.UtilService().CalculaIdade(aluno.Nascimento, dataSituacao)
                        If nIdade < 18 Then
                            stSitMat = "RF - " & dataSituacao.To_ddmmyyyy_ZeroPadded()
                            lDescSit("RF - Retido por Faltas") = 999
                        End If
                    End If
                End If
            End If

            ' Cutoff for the legend check below: dataFim normally, and for code 4 the same cutoff
            ' used in the emigration display.
            Dim dtUtil1 As Date = dataFim
            If idSituacao = 4 Then
                Select Case periodo
                    Case 1 : dtUtil1 = lDatasPeriodo(2)
                    Case 2 : dtUtil1 = lDatasPeriodo(4)
                    Case 3 : dtUtil1 = lDatasPeriodo(5)
                End Select
            End If

            ' Situations outside the enrolled set that have a real date within the cutoff add one
            ' legend line per code.
            If Not util.GetSituacoesMatriculado().Contains(idSituacao) AndAlso util.EData(dataSituacao) AndAlso dataSituacao <= dtUtil1 Then
                If Not lSitCodigoContemDisciplinasSemNota.Contains(idSituacao) Then
                    lSitCodigoContemDisciplinasSemNota.Add(idSituacao)
                    lDescSit(sit.Abreviatura & " » " & sit.Descricao) = 999
                End If
            End If

            '*** Se na data do Periodo não estava matriculado tem que sair em branco
            If Trim(stSitMat) = "" Then

                ' A blank situation is filled only in period 3 or for PIEF students, using the
                ' averbamento alinea when present and otherwise the enrolment's mencao.
                If periodo = 3 OrElse serviceMat.CheckAlunoPIEF(pkMatricula) Then
                    If idAlineaAverbamento <> 0 Then
                        Dim alinea As New GalmelioDal.DALENSINOBASICO.TabelaAvaliacaoAlinea(idAlineaAverbamento)
                        stSitMat = alinea.Valor
                        lAlineas.Add(alinea.Valor & " » " & alinea.Descricao)
                    Else
                        stSitMat = serviceMat.ListarMencaoByIdMatricula(pkMatricula, pkTurma)
                    End If
                End If

            End If

            ' The not-subject-to-evaluation motive always takes precedence over any computed
            ' situation text.
            If situacao <> "" Then stSitMat = situacao

            lLinha.Add(stSitMat) ' Só poe sit matricula no último período (exceto se for não sujeito a avaliacao )
            lLinha.Add(aluno.NumeroProcesso)
            lLinha.Add("") 'Esta parte era usado para fundir duas linhas de dados em uma linha com a nova estrutura de linha.
            lLinha.Add("")
            lLinha.Add(aluno.Nome)

            ' Values map to columns purely by position, so lLinha must match the column order
            ' built at the top.
            rptTable.Rows.Add(lLinha.ToArray)

        Next

        rptTable.AcceptChanges()

        ' Ascending by sort value, so grade legends ordered by OrdemNota come before the 999
        ' situation entries.
        Dim lDescSitOrdenada As List(Of String) = (From x In lDescSit
                                                  Order By x.Value
                                                  Select x.Key).ToList

        ' The service receives the ordered legend and returns the table it builds for the
        ' Averbamentos column, which replaces rptTable.
        rptTable = servicoUtil.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(rptTable, "Averbamentos", pkTurma, lDescSitOrdenada)

        ' Alineas and legends are gathered from the whole class, so every row carries the same
        ' joined text.
        Dim stAlineasUnidas As String = String.Join("; ", lAlineas.Distinct)
        Dim stLegendaUnidaNotas As String = String.Join("; ", lDescSitOrdenada.Distinct)


        For Each r As DataRow In rptTable.Rows
            r("Alineas") = stAlineasUnidas
            r("LegendaNotas") = stLegendaUnidaNotas

            For i As Integer = 1 To lDisciplinas.Count
                ' Zero counts become the placeholder, so a student with no absences shows "--" or
                ' an empty cell rather than 0.
                If CInt(r("FI" & i)) = 0 Then r("FI" & i) = dadosCancelados
                If CInt(r("FT" & i)) = 0 Then r("FT" & i) = dadosCancelados
            Next

            r.AcceptChanges()
        Next

        ' Alphabetical order uses NomeCompleto, so sorting stays on full names even when Nome
        ' holds abbreviated ones.
        Dim orderBy As String = "NomeCompleto"

        If ordenarAlfa = False Then
            orderBy = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        End If


        ' The column is still computed and passed through the averbamento service, then cleared
        ' here when not requested.
        If preencherAverbamentos = False Then
            For Each r As DataRow In rptTable.Rows
                r("Averbamentos") = ""
                r.AcceptChanges()
            Next
        End If

        ' The column named in orderBy was filled during row building: NomeCompleto, Num_Processo
        ' or Num_Matricula.
        Return GLOBAL_.UtilService.SortDT(Of Integer)(rptTable, orderBy, True)

    End Function

End Class
End Namespace
