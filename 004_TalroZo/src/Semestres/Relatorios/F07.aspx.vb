' Builds semester grade sheets for one class as DataTables. Each table has a leading number and
' name, a group of columns per subject, then the situation text, the process number and two legend
' cells. Each public function first swaps the requested period for the one held in the class's
' ConfigTurmaAvaliacaoSemestres and derives a date window from it. It then runs one grouped SQL
' query joining Matricula, LinhaMatricula, OfertaTurno and OfertaCurricular, and bulk-loads
' students, per-subject line situations, absences and evaluations. Finally it walks the query
' rows, building one positional string list per student. GetDatatableStructure has to receive the
' same subject list and flags as the row loop, because every row is added by position;
' UpdateFaltas is the shared absence counter. Every function ends by passing its table and legend
' collections to SetLegendas and returning it sorted by SortDT.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Imports TalroZo.DALDTOs

Namespace Semestres.Relatorios
    ''' <summary>
    ''' Holds only Shared members and no fields, so every call works from its parameters and
    ''' database reads alone and keeps nothing between calls.
    ''' </summary>
    Public Class S03

        ''' <summary>
        ''' Produces the period sheet with FJ, FI and CF per subject, plus AL when
        ''' comAlineasSeparadas. When the period Id is not among the class's configured periods, it
        ''' returns the empty but fully shaped table. soMatriculados keeps only line situations 1
        ''' and 8. comAverb lets an endorsement text replace the situation. trancado turns a blank
        ''' mark into "--".
        ''' </summary>
        Public Shared Function Listar(pkTurma As Integer,
                                      lDisciplinas As List(Of DTODisciplinasTurma),
                                      ordemProcesso As Boolean,
                                      anoLectivo As Integer,
                                      ordenarAlfa As Boolean,
                                      soMatriculados As Boolean,
                                      formatoNome As FormatoNomeAluno,
                                      trancado As Boolean,
                                      comAverb As Boolean,
                                      comAlineasSeparadas As Boolean, momentoAtivo As OrganizacaoPeriodo) As DataTable

            Dim uService As New GLOBAL_.UtilService
            Dim matriculasService As New EnsinoBasico.MatriculasNovoLayoutService
            Dim matriculasSrvE As New EnsinoSecundario.MatriculasService
            Dim faltasSrv As New EnsinoSecundario.FaltasService
            Dim uSrv As New EnsinoBasico.UtilService
            Dim lLegenda As New List(Of String)
            ' lLegendaNotas maps a legend text to an order value; assigning an existing key
            ' overwrites it, so each text is kept once. lLegenda is a plain list that gets one
            ' alinea text per evaluation that carries one.
            Dim lLegendaNotas As New Dictionary(Of String, Integer)
            ' The table is created before any check so that even the early return gives callers
            ' the expected columns; passing False, False means no CIF/AV pair and no PAT column.
            Dim dt As DataTable = GetDatatableStructure(lDisciplinas, False, False, comAlineasSeparadas)
            Dim _dataExtraSrv As New DadosExtraTurmaService

            ' The class configuration supplies the period list and the organisation id.
            ' periodosLetivos drops intercalar periods and serves both the next-period lookup and
            ' the start-of-year lookup.
            Dim _config As ConfigTurmaAvaliacaoSemestres = _dataExtraSrv.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)
            Dim periodosAgrupados = _config.Periodos
            Dim periodosLetivos = periodosAgrupados.FindAll(Function(x) Not (x.Intercalar))
            ' Only the Id of the incoming period is used; the configured instance replaces it so
            ' that Inicio, Fim and PeriodoClassico come from this class's own configuration.
            momentoAtivo = _config.Periodos.FirstOrDefault(Function(p) p.Id = momentoAtivo.Id)

            If momentoAtivo Is Nothing Then Return dt

            Dim dataI As DateTime = momentoAtivo.Inicio
            Dim dataF As DateTime = momentoAtivo.Fim
            ' dataFim starts at the period start and is passed as the lower bound of the absence
            ' window. With the yearly horizon it moves back to the earliest non-intercalar start,
            ' which needs at least one such period because Min on an empty sequence throws.
            Dim dataFim As DateTime = dataI

            ' Find returns the first non-intercalar period, in list order, that starts after the
            ' active one. Its start, or 31 August of the year the active period ends when there is
            ' none, is the cutoff used for situation 4 on subjects and on students.
            Dim proxPeriodo As OrganizacaoPeriodo = periodosLetivos.Find(Function(x) x.Inicio > momentoAtivo.Inicio)
            Dim dataIproxP As DateTime = If(proxPeriodo Is Nothing, New DateTime(momentoAtivo.Fim.Year, 8, 31), proxPeriodo.Inicio)

            ' blnAno is True when PeriodoClassico is 3; in the student-level date check it stops
            ' situation 4 from being hidden by the next-period cutoff.
            Dim blnAno As Boolean = momentoAtivo.PeriodoClassico = 3

            ' CONFIGURAÇÕES: Horizonte de contagem de AULAS/FALTAS
            ' Se horizonte configurado como ANO (False): Dados do INICIO do ANO até DATA FIM do PERIODO ATIVO
            ' Se horizonte configurado como POR PERIODO (True): Dados da Inicio do PERIODO até DATA FIM do PERIODO ATIVO
            Dim config = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(_config.IdOrganizacao)
            If config = False Then
                'BUSCA AS DATA DE INICIO DO ANO
                dataFim = periodosLetivos.Min(Function(x) x.Inicio)
            End If

            ' DADOS
            Dim sqlQuery As String = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate() {
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.Max),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "TurmaNaMatricula", SubSonic.AggregateFunction.Min),
                   New SubSonic.Aggregate(DALENSINOBASICO.LinhaMatricula.TransitaAnoColumn, "Transita", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_NivelColumn, "IDNivel", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.DataMatriculaColumn, "DataMatricula", SubSonic.AggregateFunction.GroupBy)
                   }).From(DALENSINOBASICO.Matricula.Schema).
                   InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                   InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                   InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement()

            ' Every selected column is a GroupBy aggregate except DataSituacao (Max) and
            ' TurmaNaMatricula (Min), so the built statement groups and the extra filters are
            ' appended as HAVING over grouped columns. TransitaAno and the line situation are
            ' grouped too, so one enrolment can come back as several rows, one per distinct pair.
            ' The enrolment date must also satisfy SQLDateLessOrEqual against @dataTermo.
            sqlQuery &= " HAVING " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & uService.SQLDateLessOrEqual("DataMatricula", "@dataTermo")
            ' Groups whose line situation is 9 are dropped; with soMatriculados the IN (1, 8)
            ' condition narrows the same column further.
            sqlQuery &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"

            If soMatriculados Then
                sqlQuery &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"
            End If

            ' @pkTurma and @dataTermo are the parameters the query text refers to, and @dataTermo
            ' is bound to the period end dataF; dt_ is the single source of enrolments for the
            ' rest of the function.
            Dim dt_ = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkTurma", pkTurma), New SqlClient.SqlParameter() {SQL.Parameter("DataMatricula", DALENSINOBASICO.Matricula.Columns.DataMatricula), SQL.Parameter("dataTermo", dataF)})

            ' Distinct enrolment and student ids feed the bulk loaders below, so students,
            ' situations, absences and evaluations are read once per call instead of once per row.
            Dim lMatriculas As List(Of Integer) = dt_.Distinct("PK_Matricula").ToList
            Dim lDisciplinasId As List(Of Integer) = (From x In lDisciplinas Select x.PK_Disciplina).ToList
            Dim lOfertasCurriculares As List(Of Integer) = (From x In lDisciplinas Select x.FK_OfertaCurricular).ToList

            ' htAlunos is keyed by student id and is read with the IDAluno of each query row;
            ' htNome is built from the same keys.
            Dim htAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt_.Distinct("IDAluno"))

            ' lsit is keyed "enrolment#offer", for example "120#37". Each value holds the line
            ' situation id at index 0 and a date at index 1, and these drive the per-subject codes
            ' in the loop.
            Dim lsit = matriculasService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertasCurriculares, 1)
            ' The absence table spans dataFim to dataF for the listed enrolments and subjects;
            ' UpdateFaltas later filters it per enrolment, subject, group and type.
            Dim dtFaltas = faltasSrv.DaListaNumeroFaltasPorPeriodoSecundario(lMatriculas, dataFim, dataF, lDisciplinas, momentoAtivo.PeriodoClassico, pkTurma, False)

            ' AVALIAÇÕES * DESENVOLVIMENTO DE ACORDO COM CONFIGURAÇÃO
            Dim lDisc = (New EnsinoBasico.TurmaServiceNovoLayout()).DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)
            ' The evaluation engine is primed once with every enrolment and subject, so GetAvals
            ' in the loop reads from it per enrolment, subject, group and type without further
            ' setup.
            Dim engineAval = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas.ToList, lMatriculas.ToList, momentoAtivo.Id, anoLectivo, lDisc)

            ' htSituacoes starts with each distinct enrolment situation from the query, which is
            ' what lets the student-level htSituacoes(idSituacao) lookup find its entry. Line
            ' situations 2, 4 and 10 are added later only when met.
            Dim htSituacoes As Dictionary(Of Integer, SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt_.Distinct("IDSituacao"))
            ' Loads the Configuracao row whose Fk_Escola is 1; only its VerificaRF flag is read,
            ' in the RF check further down.
            Dim configAno As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

            ' Names are formatted once for all students according to formatoNome and are read by
            ' Pk_IdentAluno when each row is built.
            Dim htNome = GLOBAL_.AlunoService.GetNomeAlunoFormatado(htAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
            ' AVERBAMENTOS
            Dim lAver As New List(Of AvaliacaoMatriculaTurma)
            Dim lAvers As New List(Of AvaliacaoMatricula)
            ' With comAverb off, both lists stay empty and the endorsement step is skipped. When
            ' it is on, lAver holds this class's endorsement links for the listed enrolments and
            ' lAvers all AvaliacaoMatricula rows for reading the text.
            If comAverb Then
                lAver = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(lMatriculas).And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection).GetList
                lAvers = New AvaliacaoMatriculaCollection().Load().GetList
            End If

            ' lNonHandle records enrolments already written, so the extra rows the grouping can
            ' return per enrolment still yield a single table row. lSituacoesAdicionadas lets each
            ' enrolment situation enter the legend once.
            Dim lNonHandle As New List(Of Integer)
            Dim lSituacoesAdicionadas As New List(Of Integer)

            ' Each row is built as number, name, then fI, fJ, cif (and ale) per subject, then
            ' situation, process number and two empty legend cells. That count must equal the
            ' columns GetDatatableStructure created, because Rows.Add maps values by position.
            For Each row As DataRow In dt_.Rows
                Dim pkMatricula As Integer = row("PK_Matricula")

                ' The first query row for an enrolment decides its output; later rows with another
                ' Transita or line situation are ignored.
                If lNonHandle.Contains(pkMatricula) Then Continue For
                lNonHandle.Add(pkMatricula)

                Dim aluno = htAlunos.Item(row("IDAluno"))

                Dim lAux As New List(Of String)
                ' A null order number becomes "0", which is also the value used when another
                ' class's enrolment has no extra record.
                Dim numero As String = uService.TryGetValue(row("NumeroOrdem"), "0")
                Dim idTurma = uService.TryGetValue(row("TurmaNaMatricula"), 0)
                ' When the enrolment's own class differs from pkTurma, the student appears here
                ' through an offer of this class. The number then comes from that enrolment's
                ' MatriculaSecundarioExtra for this class, or stays "0" when there is none.
                If Not idTurma = pkTurma Then
                    Dim extra = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema).
                    Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                    And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of MatriculaSecundarioExtra)

                    numero = "0"

                    If extra IsNot Nothing Then numero = extra.Numeracao.ToString
                End If

                ' ordemProcesso overrides every order number with the process number, so the
                ' Num_Matricula cell then repeats Num_Processo.
                If ordemProcesso Then numero = aluno.NumeroProcesso.ToString

                lAux.Add(numero)

                lAux.Add(htNome(aluno.Pk_IdentAluno))

                Dim naval As String = ""
                ' A not-evaluated enrolment gets its reason text in naval. Once naval is
                ' non-empty, every mark of the student becomes "--" and the reason replaces the
                ' situation text.
                If uService.TryGetValue(row("NaoAvaliacao"), False) Then
                    Dim motivo As New MotivoNaoSujeitoAvaliacao(uService.TryGetValue(row("IDNaoAval"), 0))

                    naval = motivo.Motivo

                End If

                ' Subjects are visited in lDisciplinas order, the same order GetDatatableStructure
                ' used to number the column groups, so the i-th subject fills group i.
                For Each dsciplina In lDisciplinas

                    Dim idTipo = 0 ' CF,PP,CA
                    ' idTipo stays 0 unless a correspondence with a non-zero key is loaded for the
                    ' subject's curriculum matrix; in this function the absence and evaluation
                    ' calls use dsciplina.IDTipo instead.
                    Dim cTipoDisc = New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, dsciplina.FK_MatrizCurricular)
                    If cTipoDisc IsNot Nothing Then
                        If cTipoDisc.Pk_CorrespondenciaTipoDisciplina <> 0 Then idTipo = cTipoDisc.Fk_TipoDisciplina
                    End If

                    ' cif starts as "--", so a subject with neither a line code nor an evaluation
                    ' shows "--". fI and fJ grow only through absence counting and print as "--"
                    ' when they stay 0.
                    Dim cif = "--" : Dim fI = 0 : Dim fJ = 0

                    Dim idSitTransicao = 0
                    Dim ale As String = ""
                    ' Built in the same "enrolment#offer" format as the lsit keys.
                    Dim cKey As String = pkMatricula & "#" & dsciplina.FK_OfertaCurricular
                    Dim dataDevePermanecerGereNF As DateTime
                    Dim devePermanecerGereNF As Boolean = False

                    ' devePermanecerGereNF is worked out only when the line has a date. For
                    ' situation 4 that date must not be after dataIproxP; for any other situation
                    ' it must not be after dataF. A date one day after dataF leaves the flag
                    ' False, so the subject falls through to the ordinary marks branch.
                    If lsit.ContainsKey(cKey) Then
                        idSitTransicao = lsit(cKey)(0)

                        If IsDate(lsit(cKey)(1)) Then
                            dataDevePermanecerGereNF = lsit(cKey)(1)
                            If idSitTransicao = 4 Then
                                If Not dataIproxP < dataDevePermanecerGereNF Then devePermanecerGereNF = True
                            Else
                                If Not dataF < dataDevePermanecerGereNF Then devePermanecerGereNF = True
                            End If
                        End If
                    End If

                    ' Line situations 2, 4 and 10 missing from the dictionary are loaded on demand
                    ' and kept only when the record exists (IsNew False). Try then returns a new
                    ' SituacaoMatricula for any id still missing.
                    If Not htSituacoes.ContainsKey(idSitTransicao) AndAlso idSitTransicao.IsIn({2, 4, 10}) Then
                        Dim newS As New SituacaoMatricula(idSitTransicao)
                        If Not newS.IsNew Then htSituacoes.Add(idSitTransicao, newS)
                    End If
                    Dim pSitM As SituacaoMatricula = htSituacoes.Try(idSitTransicao, New SituacaoMatricula)

                    ' Each line code with the flag set replaces the mark with a fixed abbreviation
                    ' and puts "abbreviation » description" into the legend with order 50;
                    ' repeated subjects overwrite the same key. Only the EF branch also counts
                    ' absences.
                    If idSitTransicao = 5 And devePermanecerGereNF = True Then
                        cif = "NF" : lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    ElseIf idSitTransicao = 4 And devePermanecerGereNF = True Then
                        cif = "EF"
                        ' UpdateFaltas adds types 1 and 3 to its first ByRef argument and type 4
                        ' to its second, so passing (fJ, fI) puts the type 1 and 3 total in fJ and
                        ' the type 4 total in fI.
                        UpdateFaltas(fJ, fI, dtFaltas, pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, dsciplina.IDTipo)
                        lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    ElseIf idSitTransicao = 2 And devePermanecerGereNF = True Then
                        cif = "AM" : lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    ElseIf idSitTransicao = 3 And devePermanecerGereNF = True Then
                        cif = "TR" : lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    ElseIf idSitTransicao = 9 And devePermanecerGereNF = True Then
                        cif = "AS" : lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    ElseIf idSitTransicao = 7 And devePermanecerGereNF = True Then
                        cif = "MT" : lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    ElseIf idSitTransicao = 10 And devePermanecerGereNF = True Then
                        cif = "AB" : lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    ElseIf idSitTransicao = 11 And devePermanecerGereNF = True Then
                        cif = "F" : lLegendaNotas(pSitM.Abreviatura & " » " & pSitM.Descricao) = 50
                    Else
                        ' In the ordinary branch absences are counted first. Then every evaluation
                        ' the engine returns for the subject is applied in turn, so the last
                        ' evaluation with a non-empty note decides cif.
                        UpdateFaltas(fJ, fI, dtFaltas, pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, dsciplina.IDTipo)

                        ' CIF PELA LEGENDA CODIFICADA
                        Dim avals = engineAval.GetAvals(pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, dsciplina.IDTipo)
                        For Each ava In avals
                            Dim idAlinea As Integer = ava.Fk_Alinea

                            ' A note takes precedence over an alinea, and a non-numeric note also
                            ' puts its description in the legend with its OrdemNotas as order.
                            ' Without separate alineas, an evaluation that has no note but has a
                            ' non-zero alinea makes the alinea value the mark.
                            If ava.ValorNota <> "" Then
                                cif = ava.ValorNota

                                If Not IsNumeric(ava.ValorNota) Then lLegendaNotas(ava.ValorNota & " » " & ava.DescricaoNota) = ava.OrdemNotas
                            ElseIf Not comAlineasSeparadas AndAlso idAlinea <> 0 Then
                                cif = ava.ValorAlinea
                                lLegenda.Add(ava.ValorAlinea & " » " & ava.DescricaoAlinea)
                            End If

                            ' With separate alineas, the alinea goes to the AL cell through ale
                            ' and never replaces the note.
                            If comAlineasSeparadas AndAlso idAlinea <> 0 Then
                                ale = ava.ValorAlinea
                                lLegenda.Add(ava.ValorAlinea & " » " & ava.DescricaoAlinea)
                            End If
                        Next

                    End If

                    ' cif is blank only when an evaluation supplied a blank value, such as a note
                    ' made of spaces or an empty alinea value; trancado turns that into "--", and
                    ' otherwise the blank is printed.
                    If Trim(cif) = "" Then
                        If trancado Then cif = "--"
                    End If

                    If naval <> "" Then cif = "--"
                    ' Values are added as fI, fJ, cif, so by position they fill FJi, FIi and CFi
                    ' in that order.
                    lAux.Add(If(fI = 0, "--", CStr(fI)))
                    lAux.Add(If(fJ = 0, "--", CStr(fJ)))
                    lAux.Add(cif)

                    If comAlineasSeparadas Then
                        lAux.Add(ale)
                    End If
                Next

                ' A null situation date falls back to 1 January 1900, which the situation 11 check
                ' then treats as earlier than any period end.
                Dim dataDeSituacao As DateTime = row.Try("DataSituacao", New DateTime(1900, 1, 1))
                Dim sit As String = ""
                Dim idSituacao As Integer = row("IDSituacao")
                ' Enrolment situations 1 and 8 print nothing. Every other situation prints its
                ' abbreviation, " - " and the date converted to text with the current culture's
                ' default format.
                If Not idSituacao.IsIn({1, 8}) Then sit = htSituacoes(idSituacao).Abreviatura & " - " & dataDeSituacao

                ' VERIFICAÇÃO ESPECIAL PARA RAPAGEM FINAL
                If configAno.VerificaRF And idSituacao = 4 Then
                    Dim idade As Integer = (New GLOBAL_.UtilService).CalculaIdade(aluno.Nascimento, dataDeSituacao)
                    If idade < 18 Then sit = "RF - " & dataDeSituacao.To_ddmmyyyy_ZeroPadded
                End If

                ' CODIFICADOS
                If idSituacao = 11 Then
                    If row.Try("DataSituacao", New DateTime(1900, 1, 1)) < dataF.Date Then Continue For
                End If

                ' VALIDACAO DA DATA DA SITUACAO
                If IsDate(dataDeSituacao) Then
                    If idSituacao = 4 Then
                        ' com a ideia de adiar a saída para final do ano por área o valor booleano tem se ser falso para verificar a data
                        ' com a ideia de adiar a saída para final do período por disciplina é posto a true.
                        If Not blnAno AndAlso dataIproxP < dataDeSituacao Then sit = ""
                    Else
                        If dataF < dataDeSituacao Then sit = ""
                    End If
                End If

                ' Each surviving enrolment situation enters the legend once with order 50, keyed
                ' the same way as the line situations.
                If Not String.IsNullOrEmpty(sit) AndAlso Not lSituacoesAdicionadas.Contains(idSituacao) AndAlso htSituacoes.ContainsKey(idSituacao) Then
                    lSituacoesAdicionadas.Add(idSituacao)
                    lLegendaNotas(htSituacoes(idSituacao).Abreviatura & " » " & htSituacoes(idSituacao).Descricao) = 50
                End If

                ' SITUAÇÃO POR NÃO AVALIAÇÃO É UM ABSOLUTO >>>
                ' E NÃO A SIGLA DA BD DE SITUAÇÂO
                ' É SEMPRE MAIS IMPORTANTE DE QUE O RESTO
                ' (IDCS2011/12 Nr 213)
                If naval <> "" Then sit = naval

                ' With comAverb, situations other than 4, 3, 2 and 7 take the endorsement text.
                ' The first link for the enrolment gives an AvaliacaoMatricula id, 0 when absent.
                ' When that id matches a row, its Avaliacao replaces sit, including a reason text
                ' just set from naval.
                If comAverb Then
                    If Not {4, 3, 2, 7}.Contains(idSituacao) Then
                        Dim idAverb As Integer = 0
                        Dim avb = lAver.Find(Function(x) x.Fk_Matricula = pkMatricula)
                        If avb IsNot Nothing Then idAverb = avb.Fk_AvaliacaoMatricula

                        Dim avbDt = lAvers.Find(Function(x) x.Pk_AvaliacaoMatricula = idAverb)
                        If avbDt IsNot Nothing Then sit = avbDt.Avaliacao
                    End If
                End If

                lAux.Add(sit)

                ' The process number is written as text and converted by the table into the Int32
                ' Num_Processo column.
                lAux.Add(aluno.NumeroProcesso.ToString)

                ' The Alineas and LegendaNotas cells are left empty here; SetLegendas receives the
                ' finished table together with both legend collections.
                lAux.Add("")
                lAux.Add("")

                dt.Rows.Add(lAux.ToArray)
            Next

            dt.AcceptChanges()

            ImpressoesPautasAvaliacaoHelper.SetLegendas(dt, lLegendaNotas, lLegenda)

            ' ORDEM
            Dim ordem As String = "Nome"
            ' Sorting uses Nome when ordenarAlfa is set, otherwise Num_Processo when ordemProcesso
            ' is set, and Num_Matricula in the remaining case.
            If Not ordenarAlfa Then ordem = If(ordemProcesso, "Num_Processo", "Num_Matricula")
            Return GLOBAL_.UtilService.SortDT(Of Integer)(dt, ordem, True)
        End Function


        ''' <summary>
        ''' Produces a period sheet with FJ, FI and CF per subject only, with no enrolment-date
        ''' filter, no soMatriculados, no endorsements and no alinea columns. It returns the empty
        ''' table when the period is not configured or ends on 1 January 1900. For yearly periods
        ''' (PeriodoClassico 3) a blank situation is filled from ListarMencaoByIdMatricula.
        ''' </summary>
        Public Shared Function ListarA(pkTurma As Integer,
                                      lDisciplinas As List(Of DTODisciplinasTurma),
                                      ordemProcesso As Boolean,
                                      anoLectivo As Integer,
                                      ordenarAlfa As Boolean,
                                      formatoNome As FormatoNomeAluno,
                                      trancado As Boolean,
                                      momentoAtivo As OrganizacaoPeriodo) As DataTable

            Dim uService As New GLOBAL_.UtilService
            Dim matriculasService As New EnsinoBasico.MatriculasNovoLayoutService
            Dim faltasSrv As New EnsinoSecundario.FaltasService
            Dim uSrv As New EnsinoBasico.UtilService
            Dim dt As DataTable = GetDatatableStructure(lDisciplinas, False, False, False)
            Dim lLegenda As New List(Of String)
            ' Same legend structures as Listar: a dictionary of text to order value and a plain
            ' list, both handed to the engine and then to SetLegendas.
            Dim lLegendaNotas As New Dictionary(Of String, Integer)
            Dim _dataExtraSrv As New DadosExtraTurmaService

            Dim _config As ConfigTurmaAvaliacaoSemestres = _dataExtraSrv.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)
            ' As in Listar, only the Id of the incoming period is used and the configured instance
            ' supplies the dates and PeriodoClassico.
            momentoAtivo = _config.Periodos.FirstOrDefault(Function(p) p.Id = momentoAtivo.Id)

            If momentoAtivo Is Nothing Then Return dt

            Dim dataI As DateTime = momentoAtivo.Inicio
            Dim dataF As DateTime = momentoAtivo.Fim
            Dim dataFim As DateTime = dataI

            ' CONFIGURAÇÕES: Horizonte de contagem de AULAS/FALTAS
            ' Se horizonte configurado como ANO (False): Dados do INICIO do ANO até DATA FIM do PERIODO ATIVO
            ' Se horizonte configurado como POR PERIODO (True): Dados da Inicio do PERIODO até DATA FIM do PERIODO ATIVO
            Dim config = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(_config.IdOrganizacao)
            ' Periods are filtered only when the yearly horizon needs the earliest start; that
            ' case still requires at least one non-intercalar period for Min.
            If config = False Then
                'BUSCA AS DATA DE INICIO DO ANO
                Dim periodosAgrupados = _config.Periodos
                Dim periodosLetivos = periodosAgrupados.FindAll(Function(x) Not (x.Intercalar))

                dataFim = periodosLetivos.Min(Function(x) x.Inicio)
            End If

            ' _dataTermo equals dataF, so lines with situation 4 and all other lines are judged
            ' against the same period end, unlike Listar, which uses the next period's start for
            ' situation 4.
            Dim _dataTermo As DateTime = dataF
            ' A period ending on the default 1 January 1900 yields the empty, already shaped table
            ' without querying.
            If dataF = New DateTime(1900, 1, 1) Then Return dt

            ' DADOS
            Dim sqlQuery As String = DALENSINOBASICO.DB.Select(New String() {
                DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula",
                DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " IDAluno",
                DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn.QualifiedName & " NumeroOrdem",
                DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " IDSituacao",
                DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " DataSituacao",
                DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " TurmaNaMatricula",
                DALENSINOBASICO.Matricula.Fk_NivelColumn.QualifiedName & " IDNivel",
                DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn.QualifiedName & " IDAnoNaTurma",
                DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn.QualifiedName & " NaoAvaliacao",
                DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn.QualifiedName & " IDNaoAval"
                }).From(DALENSINOBASICO.Matricula.Schema).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement()

            ' Filters go in a WHERE ahead of an explicit GROUP BY over every selected column. No
            ' LinhaMatricula column is selected and the offer's class is fixed to pkTurma, so each
            ' enrolment comes back as one row and no duplicate check is needed.
            sqlQuery &= " Where " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma" &
            " And " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9" &
            " group by " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.Fk_NivelColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn.QualifiedName & ", " &
            DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & ", " &
            DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn.QualifiedName

            ' Runs against BdItem.Basico with @pkTurma as the only parameter, since the query text
            ' refers to no date.
            Dim dt_ = SQL.Q(BdItem.Basico, sqlQuery, SQL.Parameter("pkTurma", pkTurma))

            ' The typed Distinct(Of Int32) yields plain integer lists for the enrolment, student
            ' and situation loaders.
            Dim lMatriculas As List(Of Integer) = dt_.Distinct(Of Int32)("PK_Matricula").ToList
            Dim lDisciplinasId As List(Of Integer) = (From x In lDisciplinas Select x.PK_Disciplina).ToList
            Dim lOfertasCurriculares As List(Of Integer) = (From x In lDisciplinas Select x.FK_OfertaCurricular).ToList

            Dim htAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt_.Distinct(Of Int32)("IDAluno"))
            Dim lsit = matriculasService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertasCurriculares, 1)
            Dim dtFaltas = faltasSrv.DaListaNumeroFaltasPorPeriodoSecundario(lMatriculas, dataFim, dataF, lDisciplinas, momentoAtivo.PeriodoClassico, pkTurma, False)
            Dim lDisc = (New EnsinoBasico.TurmaServiceNovoLayout()).DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)
            Dim engineAval = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas.ToList, lMatriculas.ToList, momentoAtivo.Id, anoLectivo, lDisc)
            Dim htSituacoes As Dictionary(Of Integer, SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt_.Distinct(Of Int32)("IDSituacao"))

            Dim htNome = GLOBAL_.AlunoService.GetNomeAlunoFormatado(htAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
            Dim configAno As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

            Dim lSituacoesAdicionadas As New List(Of Integer)

            For Each row As DataRow In dt_.Rows
                ' Try returns 0 for a null id, so the student lookup then uses key 0.
                Dim pkMatricula As Integer = row.Try("PK_Matricula", 0)
                Dim aluno = htAlunos.Item(row.Try("IDAluno", 0))
                Dim lAux As New List(Of String)
                Dim numero As String = uService.TryGetValue(row("NumeroOrdem"), "0")
                Dim idTurma = uService.TryGetValue(row("TurmaNaMatricula"), 0)
                If Not idTurma = pkTurma Then
                    Dim extra = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema).
                    Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                    And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of MatriculaSecundarioExtra)

                    numero = "0"

                    If extra IsNot Nothing Then numero = extra.Numeracao.ToString
                End If

                If ordemProcesso Then numero = aluno.NumeroProcesso.ToString


                ' A number of "0", for example from another class's enrolment without an extra
                ' record, is shown as "--".
                lAux.Add(If(numero = "0", "--", numero))
                lAux.Add(htNome(aluno.Pk_IdentAluno))

                Dim naval As String = ""
                If uService.TryGetValue(row("NaoAvaliacao"), False) Then
                    Dim motivo As New MotivoNaoSujeitoAvaliacao(uService.TryGetValue(row("IDNaoAval"), 0))

                    naval = motivo.Motivo

                End If

                For Each dsciplina In lDisciplinas
                    Dim idTipo = 0 ' CF,PP,CA
                    ' idTipo is worked out as in Listar but is not passed on; UpdateFaltas and the
                    ' engine receive dsciplina.IDTipo.
                    Dim cTipoDisc = New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, dsciplina.FK_MatrizCurricular)
                    If cTipoDisc IsNot Nothing Then
                        If cTipoDisc.Pk_CorrespondenciaTipoDisciplina <> 0 Then idTipo = cTipoDisc.Fk_TipoDisciplina
                    End If

                    Dim cif = "--" : Dim fI = 0 : Dim fJ = 0
                    Dim idSitTransicao = 0
                    Dim cKey As String = pkMatricula & "#" & dsciplina.FK_OfertaCurricular
                    Dim dataDevePermanecerGereNF As DateTime
                    Dim devePermanecerGereNF As Boolean = False

                    ' Same date rule as Listar, except that situation 4 compares against
                    ' _dataTermo, which here is the period end.
                    If lsit.ContainsKey(cKey) Then
                        idSitTransicao = lsit(cKey)(0)

                        If IsDate(lsit(cKey)(1)) Then
                            dataDevePermanecerGereNF = lsit(cKey)(1)
                            If idSitTransicao = 4 Then
                                If Not _dataTermo < dataDevePermanecerGereNF Then devePermanecerGereNF = True
                            Else
                                If Not dataF < dataDevePermanecerGereNF Then devePermanecerGereNF = True
                            End If
                        End If
                    End If

                    ' Line situation 5 always yields "NF" whatever the date flag; every other code
                    ' still needs devePermanecerGereNF.
                    If idSitTransicao = 5 Then
                        cif = "NF"
                    ElseIf idSitTransicao = 4 And devePermanecerGereNF Then
                        cif = "EF"
                        UpdateFaltas(fJ, fI, dtFaltas, pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, dsciplina.IDTipo)
                    ElseIf idSitTransicao = 2 And devePermanecerGereNF Then
                        cif = "AM"
                    ElseIf idSitTransicao = 3 And devePermanecerGereNF Then
                        cif = "TR"
                    ElseIf idSitTransicao = 9 And devePermanecerGereNF Then
                        cif = "AS"
                    ElseIf idSitTransicao = 7 And devePermanecerGereNF Then
                        cif = "MT"
                    ElseIf idSitTransicao = 10 And devePermanecerGereNF Then
                        cif = "AB"
                    ElseIf idSitTransicao = 11 And devePermanecerGereNF Then
                        cif = "F"
                    Else
                        ' The ordinary branch counts absences and then hands the mark, an integer
                        ' flag and both legend collections to the engine's Update_CF_Positiva
                        ' instead of reading evaluations here.
                        UpdateFaltas(fJ, fI, dtFaltas, pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, dsciplina.IDTipo)
                        Dim isNotaInt As Boolean = False
                        engineAval.Update_CF_Positiva(pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, dsciplina.IDTipo, cif, isNotaInt, lLegendaNotas, lLegenda)

                    End If

                    ' As in Listar, a blank mark becomes "--" only when trancado is set.
                    If Trim(cif) = "" Then
                        If trancado Then cif = "--"
                    End If

                    If naval <> "" Then cif = "--"
                    lAux.Add(If(fI = 0, "--", CStr(fI)))
                    lAux.Add(If(fJ = 0, "--", CStr(fJ)))
                    lAux.Add(cif)
                Next

                Dim dataDeSituacao As DateTime = row.Try("DataSituacao", New DateTime(1900, 1, 1))
                Dim sit As String = ""
                Dim idSituacao = row.Try("IDSituacao", 0)
                ' htSituacoes was built from the distinct situations of this same query, so every
                ' row's situation has an entry here.
                If Not idSituacao.IsIn({1, 8}) Then sit = htSituacoes(idSituacao).Abreviatura & " - " & dataDeSituacao

                ' VERIFICAÇÃO ESPECIAL PARA RAPAGEM FINAL
                If configAno.VerificaRF And idSituacao = 4 Then
                    Dim idade As Integer = (New GLOBAL_.UtilService).CalculaIdade(aluno.Nascimento, dataDeSituacao)
                    If idade < 18 Then sit = "RF - " & dataDeSituacao.To_ddmmyyyy_ZeroPadded
                End If

                ' CODIFICADOS
                If idSituacao = 11 Then
                    ' Situation 11 leaves the student out when its date is before momentoAtivo.Fim
                    ' itself, time included, whereas Listar compares with the date part of dataF.
                    If row.Try("DataSituacao", New DateTime(1900, 1, 1)) < momentoAtivo.Fim Then Continue For
                End If

                ' Only yearly periods fetch a mention, and only when no situation text is set. For
                ' situations 1 and 8, which print nothing, the mention then fills the cell.
                If Trim(sit) = "" AndAlso momentoAtivo.PeriodoClassico = 3 Then
                    sit = matriculasService.ListarMencaoByIdMatricula(pkMatricula, pkTurma)
                End If

                ' A mention makes sit non-empty, so it also adds the enrolment's own situation to
                ' the legend, even for situations 1 and 8.
                If Not String.IsNullOrEmpty(sit) AndAlso Not lSituacoesAdicionadas.Contains(idSituacao) AndAlso htSituacoes.ContainsKey(idSituacao) Then
                    lSituacoesAdicionadas.Add(idSituacao)
                    lLegendaNotas(htSituacoes(idSituacao).Abreviatura & " » " & htSituacoes(idSituacao).Descricao) = 50
                End If

                ' SITUAÇÃO POR NÃO AVALIAÇÃO É UM ABSOLUTO >>>
                ' E NÃO A SIGLA DA BD DE SITUAÇÂO
                ' É SEMPRE MAIS IMPORTANTE DE QUE O RESTO
                ' (IDCS2011/12 Nr 213)
                If naval <> "" Then sit = naval

                lAux.Add(sit)
                lAux.Add(aluno.NumeroProcesso.ToString)
                lAux.Add("")
                lAux.Add("")

                dt.Rows.Add(lAux.ToArray)
            Next

            dt.AcceptChanges()

            ' ORDEM
            Dim ordem As String = "Nome"
            If Not ordenarAlfa Then ordem = If(ordemProcesso, "Num_Processo", "Num_Matricula")

            ' The legends are attached before sorting, as in the other two functions.
            ImpressoesPautasAvaliacaoHelper.SetLegendas(dt, lLegendaNotas, lLegenda)
            Return GLOBAL_.UtilService.SortDT(Of Integer)(dt, ordem, True)
        End Function


        ''' <summary>
        ''' Produces the final sheet with FJ, FI, CF, CIF and AV per subject, AL with
        ''' comAlineasSeparadas, and PAT when eTecnologico. Endorsements are always loaded, and
        ''' comAverb, semAverbPositivos and semAverNegativos may each replace the situation.
        ''' mostraFaltasSeExcuidoPorFaltas counts absences for EF subjects. mostraCIFNegativo shows
        ''' CIF values of 9 or less. comCifPositivosNasReprov keeps CIF visible for failing
        ''' approvals.
        ''' </summary>
        Public Shared Function ListarF(pkTurma As Integer,
                               lDisciplinas As List(Of DTODisciplinasTurma),
                               ordemProcesso As Boolean,
                               anoLectivo As Integer,
                               ordenarAlfa As Boolean,
                               soMatriculados As Boolean,
                               comAverb As Boolean,
                               semAverb As Boolean,
                               semAverbPositivos As Boolean,
                               semAverNegativos As Boolean,
                               eTecnologico As Boolean,
                               comCifPositivosNasReprov As Boolean,
                               formatoNome As FormatoNomeAluno,
                               mostraFaltasSeExcuidoPorFaltas As Boolean,
                               mostraCIFNegativo As Boolean,
                               comAlineasSeparadas As Boolean, momento As OrganizacaoPeriodo) As DataTable

            Dim uService As New GLOBAL_.UtilService
            Dim matriculasService As New EnsinoBasico.MatriculasNovoLayoutService
            Dim matriculasSrvE As New EnsinoSecundario.MatriculasService
            Dim faltasSrv As New EnsinoSecundario.FaltasService
            Dim uSrv As New EnsinoBasico.UtilService
            ' Here lLegendaNotas is a List with no order values; duplicates are avoided by the
            ' Contains check for notes and by lSituacoesAdicionadas for situations.
            Dim lLegendaNotas As New List(Of String)
            Dim lLegenda As New List(Of String)
            ' True adds the CIF and AV pair per subject; eTecnologico adds the trailing PAT
            ' column, which the row loop fills only under the same flag.
            Dim dt As DataTable = GetDatatableStructure(lDisciplinas, True, eTecnologico, comAlineasSeparadas)
            Dim _dataExtraSrv As New DadosExtraTurmaService

            Dim _config As ConfigTurmaAvaliacaoSemestres = _dataExtraSrv.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)
            Dim periodosAgrupados = _config.Periodos
            Dim periodosLetivos = periodosAgrupados.FindAll(Function(x) Not (x.Intercalar))
            momento = _config.Periodos.FirstOrDefault(Function(p) p.Id = momento.Id)

            If momento Is Nothing Then Return dt

            Dim dataI As DateTime = momento.Inicio
            Dim dataF As DateTime = momento.Fim
            Dim dataFim As DateTime = dataI

            Dim proxPeriodo As OrganizacaoPeriodo = periodosLetivos.Find(Function(x) x.Inicio > momento.Inicio)
            ' Same next-period cutoff as in Listar, used for situation 4 lines and students.
            Dim dataIproxP As DateTime = If(proxPeriodo Is Nothing, New DateTime(momento.Fim.Year, 8, 31), proxPeriodo.Inicio)

            Dim blnAno As Boolean = momento.PeriodoClassico = 3
            ' CONFIGURAÇÕES: Horizonte de contagem de AULAS/FALTAS
            ' Se horizonte configurado como ANO (False): Dados do INICIO do ANO até DATA FIM do PERIODO ATIVO
            ' Se horizonte configurado como POR PERIODO (True): Dados da Inicio do PERIODO até DATA FIM do PERIODO ATIVO
            Dim config = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(_config.IdOrganizacao)
            If config = False Then
                'BUSCA AS DATA DE INICIO DO ANO
                dataFim = periodosLetivos.Min(Function(x) x.Inicio)
            End If


            ' DADOS
            Dim sqlQuery As String = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate() {
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.Max),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "TurmaNaMatricula", SubSonic.AggregateFunction.Min),
                   New SubSonic.Aggregate(DALENSINOBASICO.LinhaMatricula.TransitaAnoColumn, "Transita", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_NivelColumn, "IDNivel", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                   New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", SubSonic.AggregateFunction.GroupBy)
                   }).From(DALENSINOBASICO.Matricula.Schema).
                   InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                   InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                   InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement()

            ' Unlike Listar there is no enrolment-date condition; only the class and the excluded
            ' line situation 9 are filtered, plus IN (1, 8) with soMatriculados.
            sqlQuery &= " HAVING " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
            sqlQuery &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"

            If soMatriculados Then
                sqlQuery &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"
            End If

            Dim dt_ = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkTurma", pkTurma))

            Dim lMatriculas As List(Of Integer) = dt_.Distinct(Of Int32)("PK_Matricula").ToList
            Dim lDisciplinasId As List(Of Integer) = (From x In lDisciplinas Select x.PK_Disciplina).ToList
            Dim lOfertasCurriculares As List(Of Integer) = (From x In lDisciplinas Select x.FK_OfertaCurricular).ToList

            Dim htAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt_.Distinct(Of Int32)("IDAluno"))

            Dim lsit = matriculasService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertasCurriculares, 1)
            Dim htSituacoes As Dictionary(Of Integer, SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt_.Distinct(Of Int32)("IDSituacao"))

            Dim htNome = GLOBAL_.AlunoService.GetNomeAlunoFormatado(htAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

            Dim dtFaltas = faltasSrv.DaListaNumeroFaltasPorPeriodoSecundario(lMatriculas, dataFim, dataF, lDisciplinas, momento.PeriodoClassico, pkTurma, False)

            ' AVALIAÇÕES * DESENVOLVIMENTO DE ACORDO COM CONFIGURAÇÃO
            Dim lDisc = (New EnsinoBasico.TurmaServiceNovoLayout()).DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)
            Dim engineAval = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas.ToList, lMatriculas.ToList, momento.Id, anoLectivo, lDisc)

            ' DEVOLVE RELAÇÃO ENTRE PK_AVALIACAO E A PK_LINHAMATRICULANOTAS
            Dim htPauta = ImpressaoAvaliacoesHelper.GetPksLinhaMatriculaNota(lMatriculas, lOfertasCurriculares)
            Dim configAno As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

            ' AVERBAMENTOS
            Dim lAver As List(Of AvaliacaoMatriculaTurma) = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(lMatriculas).And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection).GetList
            Dim lAvers As List(Of AvaliacaoMatricula) = New AvaliacaoMatriculaCollection().Load().GetList

            Dim lNonHandle As New List(Of Integer)
            Dim lSituacoesAdicionadas As New List(Of Integer)

            For Each row As DataRow In dt_.Rows
                Dim pkMatricula As Integer = row("PK_Matricula")

                ' Same one-row-per-enrolment rule as Listar: the first grouped row wins.
                If lNonHandle.Contains(pkMatricula) Then Continue For
                lNonHandle.Add(pkMatricula)

                Dim aluno = htAlunos.Item(row("IDAluno"))
                Dim lAux As New List(Of String)
                Dim numero As String = uService.TryGetValue(row("NumeroOrdem"), "0")
                Dim idTurma = uService.TryGetValue(row("TurmaNaMatricula"), 0)
                If Not idTurma = pkTurma Then
                    Dim extra = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema).
                    Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                    And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of MatriculaSecundarioExtra)

                    numero = "0"

                    If extra IsNot Nothing Then numero = extra.Numeracao.ToString
                End If

                If ordemProcesso Then numero = aluno.NumeroProcesso.ToString

                lAux.Add(numero)
                lAux.Add(htNome(aluno.Pk_IdentAluno))

                Dim naval As String = ""
                If uService.TryGetValue(row("NaoAvaliacao"), False) Then
                    Dim motivo As New MotivoNaoSujeitoAvaliacao(uService.TryGetValue(row("IDNaoAval"), 0))

                    naval = motivo.Motivo

                End If

                ' idAverb is resolved once per student before the subjects, so every subject's
                ' approval check sees the same endorsement id, 0 when none is linked.
                Dim idAverb As Integer = 0
                Dim avb = lAver.Find(Function(x) x.Fk_Matricula = pkMatricula)
                If avb IsNot Nothing Then idAverb = avb.Fk_AvaliacaoMatricula

                ' The first active HabilitacoesSecundario of the student, if any, gives both the
                ' PAT value and the grade exceptions used in the approval rule.
                Dim paternidade = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).
                Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).
                And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)

                Dim PAT = 0
                ' Pat goes through CDouble and then CInt, which rounds half to even; a Pat of 12.5
                ' becomes 12 and one of 13.5 becomes 14. Without a record PAT stays 0.
                If paternidade IsNot Nothing Then PAT = CInt(uService.CDouble(paternidade.Pat))

                For Each dsciplina In lDisciplinas

                    Dim idTipo = 0 ' CF,PP,CA
                    Dim cTipoDisc = New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, dsciplina.FK_MatrizCurricular)
                    If cTipoDisc IsNot Nothing Then
                        If cTipoDisc.Pk_CorrespondenciaTipoDisciplina <> 0 Then idTipo = cTipoDisc.Fk_TipoDisciplina
                    End If

                    ' notaCif, apv and ale all start as "--", so a subject with no grade line or
                    ' no evaluation prints "--" in CIF, AV and AL.
                    Dim cif = "--" : Dim fI = 0 : Dim fJ = 0
                    Dim notaCif = "--"
                    Dim apv = "--"
                    Dim ale = "--"

                    Dim idSitTransicao = 0
                    Dim cKey As String = pkMatricula & "#" & dsciplina.FK_OfertaCurricular
                    Dim dataDevePermanecerGereNF As DateTime
                    Dim devePermanecerGereNF As Boolean = False

                    ' Same date rule as Listar, with dataIproxP for situation 4 and dataF for the
                    ' rest.
                    If lsit.ContainsKey(cKey) Then
                        idSitTransicao = lsit(cKey)(0)

                        If IsDate(lsit(cKey)(1)) Then
                            dataDevePermanecerGereNF = lsit(cKey)(1)
                            If idSitTransicao = 4 Then
                                If Not dataIproxP < dataDevePermanecerGereNF Then devePermanecerGereNF = True
                            Else
                                If Not dataF < dataDevePermanecerGereNF Then devePermanecerGereNF = True
                            End If
                        End If
                    End If

                    If idSitTransicao = 5 And devePermanecerGereNF Then
                        cif = "NF"
                    ElseIf idSitTransicao = 4 And devePermanecerGereNF Then
                        cif = "EF"

                        ' ALTERAÇÃO AO SISTEMA PONDERADO SEGUNDO DIRETIVAS DR-CENTRO
                        If mostraFaltasSeExcuidoPorFaltas Then
                            Dim nFilterD As String = "Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & dsciplina.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & dsciplina.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & idTipo
                            Dim nRowsD() As DataRow = dtFaltas.Select(nFilterD & " AND Fk_TipoDisciplina = " & idTipo)
                            For Each nRow In nRowsD
                                Dim faltas As Integer = uService.TryGetValue(nRow("Faltas"), 0)

                                Select Case uService.TryGetValue(nRow("Fk_TipoFalta"), 0)
                                    Case 1
                                        fJ += faltas
                                    Case 3
                                        fJ += faltas
                                    Case 4
                                        fI += faltas
                                End Select
                            Next
                        End If
                        ' FALTAS EXCLUIDOS POR FALTAS
                    ElseIf idSitTransicao = 2 And devePermanecerGereNF Then
                        cif = "AM"
                    ElseIf idSitTransicao = 3 And devePermanecerGereNF Then
                        cif = "TR"
                    ElseIf idSitTransicao = 9 And devePermanecerGereNF Then
                        cif = "AS"
                    ElseIf idSitTransicao = 7 And devePermanecerGereNF Then
                        cif = "MT"
                    ElseIf idSitTransicao = 10 And devePermanecerGereNF Then
                        cif = "AB"
                    ElseIf idSitTransicao = 11 And devePermanecerGereNF Then
                        cif = "F"
                    Else
                        ' UpdateFaltas here receives idTipo from the correspondence record, while
                        ' GetAvals keeps dsciplina.IDTipo.
                        UpdateFaltas(fJ, fI, dtFaltas, pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, idTipo)


                        Dim avals = engineAval.GetAvals(pkMatricula, dsciplina.PK_Disciplina, dsciplina.FK_GrupoOpcaoDisciplinar, dsciplina.IDTipo)
                        For Each ava In avals
                            Dim idAlinea As Integer = ava.Fk_Alinea

                            ' Same precedence as Listar: a note beats an alinea, and a non-numeric
                            ' note adds its legend text only if that exact text is not already
                            ' listed.
                            If ava.ValorNota <> "" Then ' RESULTADO INTEIRO
                                cif = ava.ValorNota
                                If Not IsNumeric(ava.ValorNota) AndAlso Not lLegendaNotas.Contains(ava.ValorNota & " » " & ava.DescricaoNota) Then lLegendaNotas.Add(ava.ValorNota & " » " & ava.DescricaoNota)
                            ElseIf Not comAlineasSeparadas AndAlso idAlinea <> 0 Then
                                cif = ava.ValorAlinea
                                lLegenda.Add(ava.ValorAlinea & " » " & ava.DescricaoAlinea)
                            End If

                            If comAlineasSeparadas AndAlso idAlinea <> 0 Then
                                ale = ava.ValorAlinea
                                lLegenda.Add(ava.ValorAlinea & " » " & ava.DescricaoAlinea)
                            End If

                            ' The CIF and approval lookup runs inside the evaluation loop, so it
                            ' repeats for each evaluation against the same grade line; a subject
                            ' with no evaluations never reaches it.
                            Dim idLinha As Integer = htPauta.Try(cKey, 0)
                            If idLinha <> 0 Then
                                ' PRECISO EXTRAIR APV COM OU SEM DECIMAIS PARA ALDRABAR CIF POSITIVO NAS AVALIAÇÕES NEGATIVAS 
                                Dim nota As New InovarDal.DALENSINOBASICO.LinhaMatriculaNotasSecundario(InovarDal.DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, idLinha)

                                ' GESTÃO PELAS DIRETIVAS DO NÍVEL SECUNDÁRIO
                                If mostraCIFNegativo Then
                                    notaCif = If(nota.Nota_Cif = 0, "0", nota.Nota_Cif.ToString)
                                Else
                                    If nota.Nota_Cif > 9 Then
                                        notaCif = If(nota.Nota_Cif = 0, "0", nota.Nota_Cif.ToString)
                                    End If
                                End If

                                ' GESTÃO PELAS DIRETIVAS DO NÍVEL SECUNDÁRIO
                                Select Case nota.Fk_Avaliacao
                                    Case 1
                                        apv = "P" : notaCif = "--"
                                    Case 2

                                        ' With cif "8" and endorsement id 5, nDec is 8, which is
                                        ' above 7, so "SP". A cif of "7", any other endorsement,
                                        ' or a non-numeric cif (counted as 0) gives "NP".
                                        Dim nDec As Double = If(IsNumeric(cif), uService.CDouble(cif), 0)
                                        apv = If((idAverb = 5 And nDec > 7), "SP", "NP")

                                        If paternidade IsNot Nothing Then
                                            Dim patNotaExcepcao = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).
                                            Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(paternidade.Pk_HabilitacoesSecundario).
                                            And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(dsciplina.PK_Disciplina).
                                            And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(dsciplina.FK_GrupoOpcaoDisciplinar).ExecuteSingle(Of DALIDENT.HabilitacoesSecundarioNota)

                                            ' A grade record for this subject and group can turn
                                            ' "SP" back into "NP". This applies only when the
                                            ' curriculum list from DaListaAnosQueDisciplinaNaoTem
                                            ' is empty and the class's Fk_Ano is 15 or 16. For
                                            ' example, Fk_Ano 15 with Nota10Ano "9" and cif "8"
                                            ' yields "NP"; values "E" and "E)" never trigger it.
                                            If patNotaExcepcao IsNot Nothing Then
                                                ' VERIFICAR O ULTIMO ANO DA TURMA DA MATRICULA PARA EVITAR APLICAR REGRAS DE EXCEÇÃO AOS ANOS
                                                Dim lAnosEx As List(Of Integer) = (New EnsinoSecundario.SecundarioService()).DaListaAnosQueDisciplinaNaoTem(paternidade.Fk_Curriculo, patNotaExcepcao.Fk_Disciplina, patNotaExcepcao.Fk_TipoDisciplina)
                                                If lAnosEx.Count = 0 Then
                                                    Dim trms = New Turma(pkTurma)
                                                    If trms.Fk_Ano = 15 Then
                                                        If Not patNotaExcepcao.Nota10Ano.IsIn({"E", "E)"}) And uService.CDouble(patNotaExcepcao.Nota10Ano) < 10 And nDec < 10 Then
                                                            apv = "NP"
                                                        End If
                                                    ElseIf trms.Fk_Ano = 16 Then
                                                        If Not patNotaExcepcao.Nota11Ano.IsIn({"E", "E)"}) And uService.CDouble(patNotaExcepcao.Nota11Ano) < 10 And nDec < 10 Then
                                                            apv = "NP"
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' On this branch the CIF is hidden unless
                                        ' comCifPositivosNasReprov is set.
                                        If comCifPositivosNasReprov = False Then notaCif = "--"
                                    Case 3
                                        apv = "A"
                                    Case 4

                                        apv = "NA"

                                        ' On "NA", a CIF above 9 is hidden when the mark is below
                                        ' 8 and the flag is off; notaCif "12" with cif "7" becomes
                                        ' "--".
                                        If (IsNumeric(notaCif) AndAlso uService.CDouble(notaCif) > 9) And uService.CDouble(cif) < 8 And Not comCifPositivosNasReprov Then notaCif = "--"

                                    Case 5
                                        apv = "AE"
                                End Select
                            End If
                        Next

                    End If

                    ' A not-evaluated reason blanks the mark but leaves CIF, AV and AL as
                    ' computed.
                    If naval <> "" Then cif = "--"

                    ' For the subject whose id is 11, the CIF cell repeats the mark, including
                    ' codes such as "NF" or "--".
                    If dsciplina.PK_Disciplina = 11 Then
                        notaCif = cif ' IDCS2011/12 Nr 189
                    End If

                    lAux.Add(If(fI = 0, "--", CStr(fI)))
                    lAux.Add(If(fJ = 0, "--", CStr(fJ)))
                    lAux.Add(cif)
                    ' Cells go in the order fI, fJ, cif, CIF, AV (and AL), matching FJi, FIi, CFi,
                    ' CIFi, AVi and ALi by position; a CIF of "0" prints as "--".
                    lAux.Add(If(notaCif = "0", "--", notaCif))
                    lAux.Add(apv)

                    If comAlineasSeparadas Then
                        lAux.Add(ale)
                    End If
                Next

                Dim dataDeSituacao As DateTime = row.Try("DataSituacao", New DateTime(1900, 1, 1))
                Dim sit As String = ""
                Dim idSituacao As Integer = row("IDSituacao")
                If Not idSituacao.IsIn({1, 8}) Then sit = htSituacoes(idSituacao).Abreviatura & " - " & dataDeSituacao

                ' VERIFICAÇÃO ESPECIAL PARA RAPAGEM FINAL
                If configAno.VerificaRF And idSituacao = 4 Then
                    Dim idade As Integer = (New GLOBAL_.UtilService).CalculaIdade(aluno.Nascimento, dataDeSituacao)
                    If idade < 18 Then sit = "RF - " & dataDeSituacao.To_ddmmyyyy_ZeroPadded
                End If

                ' CODIFICADOS
                If idSituacao = 11 Then
                    ' Same exclusion as Listar: a student with situation 11 dated before the
                    ' period end's date is left out, and its other query rows too.
                    If row.Try("DataSituacao", New DateTime(1900, 1, 1)) < dataF.Date Then Continue For
                End If

                ' VALIDACAO DA DATA DA SITUACAO
                If IsDate(dataDeSituacao) Then
                    If idSituacao = 4 Then
                        ' com a ideia de adiar a saída para final do ano por área o valor booleano tem se ser falso para verificar a data
                        ' com a ideia de adiar a saída para final do período por disciplina é posto a true.
                        If Not blnAno AndAlso dataIproxP < dataDeSituacao Then sit = ""
                    Else
                        If dataF < dataDeSituacao Then sit = ""
                    End If
                End If

                ' For situations other than 4, 3, 2 and 7, averbamento is the AvaliacaoMatricula
                ' whose id is idAverb. comAverb applies it always, semAverbPositivos only when its
                ' id is not 1 or 3, and semAverNegativos only when it is not 2, 4 or 5. Each
                ' applicable flag writes the same text.
                If Not {4, 3, 2, 7}.Contains(idSituacao) Then
                    Dim averbamento = lAvers.Find(Function(x) x.Pk_AvaliacaoMatricula = idAverb)
                    If comAverb Then
                        If averbamento IsNot Nothing Then sit = averbamento.Avaliacao
                    End If

                    If semAverbPositivos Then
                        If averbamento IsNot Nothing Then
                            If Not {1, 3}.Contains(averbamento.Pk_AvaliacaoMatricula) Then sit = averbamento.Avaliacao
                        End If
                    End If

                    If semAverNegativos Then
                        If averbamento IsNot Nothing Then
                            If Not {2, 4, 5}.Contains(averbamento.Pk_AvaliacaoMatricula) Then sit = averbamento.Avaliacao
                        End If
                    End If
                End If

                ' Situation legend entries use " - " as the separator; note entries use " » ".
                If Not String.IsNullOrEmpty(sit) AndAlso Not lSituacoesAdicionadas.Contains(idSituacao) AndAlso htSituacoes.ContainsKey(idSituacao) Then
                    lSituacoesAdicionadas.Add(idSituacao)
                    lLegendaNotas.Add(htSituacoes(idSituacao).Abreviatura & " - " & htSituacoes(idSituacao).Descricao)
                End If

                ' SITUAÇÃO POR NÃO AVALIAÇÃO É UM ABSOLUTO >>>
                ' E NÃO A SIGLA DA BD DE SITUAÇÂO
                ' É SEMPRE MAIS IMPORTANTE DE QUE O RESTO
                ' (IDCS2011/12 Nr 213)
                If naval <> "" Then sit = naval

                lAux.Add(sit)
                lAux.Add(aluno.NumeroProcesso.ToString)
                lAux.Add("")
                lAux.Add("")
                ' PAT is appended last so that it lands in the PAT column that
                ' GetDatatableStructure adds only when eTecnologico is set.
                If eTecnologico Then lAux.Add(PAT.ToString)
                dt.Rows.Add(lAux.ToArray)
            Next

            dt.AcceptChanges()

            ' ORDEM
            Dim ordem As String = "Nome"
            If Not ordenarAlfa Then ordem = If(ordemProcesso, "Num_Processo", "Num_Matricula")

            ImpressoesPautasAvaliacaoHelper.SetLegendas(dt, lLegendaNotas, lLegenda)
            Return GLOBAL_.UtilService.SortDT(Of Integer)(dt, ordem, True)
        End Function


        ''' <summary>
        ''' Adds to the two ByRef counters the Faltas of every absence row matching the enrolment,
        ''' subject, group and subject type. Rows of types 1 and 3 go to fi, type 4 to fj, other
        ''' types are ignored, and null values count as 0. The counters are only added to, so
        ''' callers start them at 0; no match leaves both unchanged.
        ''' </summary>
        Public Shared Sub UpdateFaltas(ByRef fi As Integer, ByRef fj As Integer, ByVal dtFaltas As DataTable, ByVal idMatricula As Integer,
                                       ByVal idDisciplina As Integer, ByVal idGrupo As Integer, idTipo As Integer)
            ' ATUALIZAR FALTAS DAS TURMAS
            Dim nFilterD As String = "Fk_Matricula = " & idMatricula & " AND Fk_Disciplina = " & idDisciplina & " AND Fk_GrupoOpcaoDisciplinar = " & idGrupo & " AND Fk_TipoDisciplina = " & idTipo
            ' DataTable.Select evaluates the filter as an expression, so dtFaltas must carry
            ' Fk_Matricula, Fk_Disciplina, Fk_GrupoOpcaoDisciplinar and Fk_TipoDisciplina columns
            ' or the call throws.
            Dim nRowsD() As DataRow = dtFaltas.Select(nFilterD)
            For Each nRow In nRowsD
                Dim faltas As Integer = nRow.Try("Faltas", 0)

                Select Case nRow.Try("Fk_TipoFalta", 0)
                    Case 1
                        fi += faltas
                    Case 3
                        fi += faltas
                    Case 4
                        fj += faltas
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Defines the column set that every row must fill by position. With two subjects, comCIF
        ''' and comAlinea, the columns are Num_Matricula and Nome, then FJ, FI, CF, CIF, AV and AL
        ''' for subjects 1 and 2, then Averbamentos, Num_Processo, Alineas and LegendaNotas: 18
        ''' columns, or 19 with PAT.
        ''' </summary>
        Private Shared Function GetDatatableStructure(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), comCIF As Boolean, comPAT As Boolean, comAlinea As Boolean) As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("Num_Matricula", GetType(String))
            dt.Columns.Add("Nome", GetType(String))

            ' Subjects are numbered from 1 in enumeration order, which must match the order the
            ' row loops walk lDisciplinas.
            For i As Integer = 1 To lDisciplinas.Count
                dt.Columns.Add("FJ" & i, GetType(String))
                dt.Columns.Add("FI" & i, GetType(String))
                dt.Columns.Add("CF" & i, GetType(String))
                If comCIF Then
                    dt.Columns.Add("CIF" & i, GetType(String))
                    dt.Columns.Add("AV" & i, GetType(String))
                End If

                If comAlinea Then
                    dt.Columns.Add("AL" & i, GetType(String))
                End If
            Next

            dt.Columns.Add("Averbamentos", GetType(String))
            ' Num_Processo and PAT are Int32 while the loops add strings, so the table converts a
            ' value such as "1234" when the row is added; the sort by Num_Processo then works on
            ' numbers.
            dt.Columns.Add("Num_Processo", GetType(Int32))
            dt.Columns.Add("Alineas", GetType(String))
            dt.Columns.Add("LegendaNotas", GetType(String))
            If comPAT Then dt.Columns.Add("PAT", GetType(Int32))
            dt.AcceptChanges()

            Return dt
        End Function


    End Class


End Namespace
