' Builds two report data sets for a class evaluation map from enrolment, situation and
' grade-proposal data. ImprimeA01B returns a DataTable with one row per enrolment: a number, a
' name, four grade cells per discipline, a situation note, the process number and, on the first
' row only, a legend of non-numeric proposal codes. ImprimeA01C returns a list with one entry per
' enrolment, holding criterion, teacher and final grades for each discipline and non-intercalar
' moment. It recalculates criterion grades unless a moment's proposals are locked. Both read the
' same transition lookup keyed "matricula#oferta", where for most codes a situation dated before
' the period end replaces grades with a fixed label. DaNotaNoPeriodo supplies the already-graded
' earlier periods that ImprimeA01B shows.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic

Namespace Semestres
''' <summary>
''' Holds only shared functions and keeps no state between calls, so every call queries the database
''' again.
''' </summary>
Public Class AO1

    ''' <summary>
    ''' Rows come from a grouped query over enrolment lines in this class's curricular offers.
    ''' lDisciplinas fixes the order of the grade columns and, through FK_OfertaCurricular and
    ''' FK_MatrizCurricular, which situations and proposals are read. periodo sets the cutoff date
    ''' and decides which moments fill cells.
    ''' </summary>
    Public Shared Function ImprimeA01B(pkTurma As Integer, periodo As InovarDal.IdentOrmModel.OrganizacaoPeriodo, lDisciplinas As List(Of DALDTOs.DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, nomeAbreviado As Boolean) As DataTable

        Dim utils As New TalroZo.GLOBAL_.UtilService
        Dim _mService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim _mServiceSec As New EnsinoSecundario.MatriculasService
        Dim listDistinctNotasProposta As New List(Of String)
        Dim acrescentaDescricao As String = ""
        Dim tableDados As New DataTable
        ' The end of the selected period is the cutoff. Discipline situations dated before it turn
        ' grades into labels. Enrolment situations dated after it are hidden unless verificaDatas
        ' is set.
        Dim dataEstipulada As Date = periodo.Fim
        ' True only when the selected period is Periodo3. The enrolment situation note is then
        ' kept even if it is dated after periodo.Fim.
        Dim verificaDatas As Boolean = If(periodo.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo3, True, False)
        Dim _turma = New InovarDal.DALENSINOBASICO.Turma(pkTurma)
        ' When the class's Fk_Ano is 14, 15 or 16, a discipline with no situation entry shows "--"
        ' in its four cells instead of blanks.
        Dim ehProfissional = {14, 15, 16}.Contains(_turma.Fk_Ano)

        'Verifica se o aluno tem situação de matricula anterior à data do periodo selecionado
        '------------------------------------------------------------------------------------
        tableDados.Columns.Add("Num_Matricula", GetType(String))
        tableDados.Columns.Add("Nome", GetType(String))

        For i = 1 To lDisciplinas.Count

            tableDados.Columns.Add("Discp" & i & "_1P", GetType(String))
            tableDados.Columns.Add("Discp" & i & "_2P", GetType(String))
            tableDados.Columns.Add("Discp" & i & "_3P", GetType(String))
            tableDados.Columns.Add("Discp" & i & "_4P", GetType(String))

        Next
        tableDados.Columns.Add("Averbamentos", GetType(String))
        ' Num_Processo is typed Integer, so the process-number string added later is converted by
        ' the DataTable when the row is added.
        tableDados.Columns.Add("Num_Processo", GetType(Integer))
        tableDados.Columns.Add("Alineas", GetType(String))
        tableDados.AcceptChanges()

        ' The query groups by every non-aggregated column, and the appended HAVING on
        ' OfertaCurricular.Fk_Turma keeps only enrolments with a line in an offer of this class.
        ' One enrolment can still return several rows, for example when its lines differ in
        ' Transita or line situation, so duplicates are removed later. IDSituacao and
        ' TurmaNaMatricula take the group minimum, and DataSituacao takes the maximum.
        Dim strSQL = DB.Select(New Aggregate() {New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                                New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                                New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                                New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min),
                                                New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                                                New Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.Min),
                                                New Aggregate(LinhaMatricula.TransitaAnoColumn, "Transita", AggregateFunction.GroupBy),
                                                New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", AggregateFunction.GroupBy),
                                                New Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                                                New Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                                                New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                                                New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                                New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy)}).
            From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement() & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
        ' Runs the built SQL text on the basic-education provider, binding pkTurma to the @pkTurma
        ' parameter used in the HAVING clause.
        Dim sqlReader As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSQL, SQL.Parameter(Of Integer)("pkTurma", pkTurma))
        Dim lIdsMatricula = sqlReader.Distinct(Of Integer)("PK_Matricula").ToList
        Dim ofertas As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList
        ' matriz holds FK_OfertaCurricular ids, and these are the offer ids used by the situation
        ' lookup and its keys.
        Dim matriz As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList
        ' Student records, which supply name and process number, are fetched once for all distinct
        ' IDAluno values and then indexed by student id for each row.
        Dim dicAluno = EnsinoBasico.UtilService.DaIdentAlunos(sqlReader.Distinct(Of Integer)("IDAluno"))

        ' Situations come back keyed "PK_Matricula#FK_OfertaCurricular". Index 0 holds a
        ' transition code and index 1 a date-like value. For example, enrolment 120 in offer 7 is
        ' looked up as "120#7".
        Dim lTodasSituacoes = _mService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lIdsMatricula, matriz, 1)

        'Dados dos Momentos de avaliação da turma
        Dim lstMomentos = MomentosAvaliacaoHelper.GetAllMomentos(pkTurma, AppItem.Pauta)
        ' The organization type is read from the first moment's organization, so the class must
        ' have at least one moment. The type chooses which cell layout the grade loop fills.
        Dim tipoPeriodo = DataAcessFactorys.OrganizacaoFactory.GetById(lstMomentos.FirstOrDefault.IdOrganizacao).Tipo

        'Verifica se existem disciplinas com restrição de AO que são anuais / por Ofertas
        Dim propostasAnuaisSemestres As New Dictionary(Of Integer, List(Of DTOAlunoPropostaAvaliacao))
        ' For each discipline, every OfertaTurno of its curricular matrix is gathered and passed
        ' to GetPropostas. The query filters only by matrix, not by this class. Results are keyed
        ' by FK_MatrizCurricular, so disciplines sharing a matrix share one entry, and the last
        ' one written wins.
        For Each prop In lDisciplinas
            Dim idsOfertas As List(Of Integer) = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).
                From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                Where(OfertaCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(prop.FK_MatrizCurricular).
                ExecuteDataSet.Tables(0).Distinct(OfertaTurno.Columns.Pk_OfertaTurno)
            propostasAnuaisSemestres(prop.FK_MatrizCurricular) = AvaliacaoPropostasService.GetPropostas(False, pkTurma, idsOfertas, prop.FK_MatrizCurricular, lstMomentos, "", "")
        Next

        'Dados do Provider do Basico
        '----------------------------
        Dim tableSitMat As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(sqlReader.Distinct(Of Integer)("IDSituacao"))

        ' Tracks enrolments already written. Only the first grouped row of each PK_Matricula
        ' produces a report row.
        Dim totalMatriculasProcessadas As New List(Of Integer)

        For Each row As DataRow In sqlReader.Rows

            Dim _alunoAtual = CInt(row.Item("PK_Matricula"))
            If totalMatriculasProcessadas.Contains(_alunoAtual) Then
            Else
                totalMatriculasProcessadas.Add(_alunoAtual)

                Dim aluno = dicAluno(row.Try("IDAluno", 0))
                Dim valoresAluno As New List(Of String)

                ' The displayed number starts as the class order number. It is replaced by the
                ' Numeracao stored for this class in MatriculaSecundarioExtra when the enrolment's
                ' own class (minimum Fk_Turma) differs, and by the process number when
                ' ordemProcesso is set. A value of 0 prints as blank.
                Dim lineNrMatricula As Integer = utils.TryGetValue(Of Integer)(row.Item("NumeroOrdem"), 0)

                Dim idTurmaNaMatricula = utils.TryGetValue(Of Integer)(row.Item("TurmaNaMatricula"), 0)
                If pkTurma <> idTurmaNaMatricula Then
                    lineNrMatricula = DB.Select(MatriculaSecundarioExtra.Columns.Numeracao).From(MatriculaSecundarioExtra.Schema).
                        Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(_alunoAtual).
                        And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)
                End If

                If ordemProcesso = True Then
                    lineNrMatricula = aluno.NumeroProcesso
                End If

                valoresAluno.Add(If(lineNrMatricula = 0, "", lineNrMatricula.ToString))
                valoresAluno.Add(If(nomeAbreviado, utils.ReduzNomeEColocaPriLetraMaiuscula(aluno.Nome), aluno.Nome))

                Dim situMat As String = ""

                ' An enrolment flagged as not subject to evaluation gets its motive text in
                ' situMat. A non-empty situMat later blanks the grade cells filled from proposals
                ' and replaces the Averbamentos text.
                If utils.TryGetValue(Of Boolean)(row.Item("NaoAvaliacao"), False) = True Then
                    Dim idNaoAval = utils.TryGetValue(Of Integer)(row.Item("IDNaoAval"), 0)
                    Dim nomNaoAval = New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(idNaoAval)
                    situMat = nomNaoAval.Motivo
                End If

                For Each rowTurma In lDisciplinas
                    Dim tipodisc = (New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular,
                                                                                                rowTurma.FK_MatrizCurricular)).Fk_TipoDisciplina
                    ' Four cells per discipline, one for each column _1P to _4P. Each starts
                    ' blank, or "--" in the Fk_Ano case, and may be overwritten by a situation
                    ' label or by proposal data.
                    Dim ditchp1 As String = ""
                    Dim ditchp2 As String = ""
                    Dim ditchp3 As String = ""
                    Dim ditchp4 As String = ""
                    Dim idTrans As Integer = 0
                    If ehProfissional Then
                        ditchp1 = "--"
                        ditchp2 = "--"
                        ditchp3 = "--"
                        ditchp4 = "--"
                    End If
                    Dim verificaMatriculaAtual As Boolean = False
                    Dim key As String = _alunoAtual & "#" & rowTurma.FK_OfertaCurricular
                    ' A situation entry always clears the defaults back to blank.
                    ' verificaMatriculaAtual becomes true only when the value at index 1 is a date
                    ' earlier than periodo.Fim, and only then can a label be chosen.
                    If lTodasSituacoes.ContainsKey(key) Then
                        idTrans = CInt(lTodasSituacoes.Item(key)(0))
                        ditchp1 = ""
                        ditchp2 = ""
                        ditchp3 = ""
                        ditchp4 = ""
                        If IsDate(lTodasSituacoes.Item(key)(1)) Then
                            Dim desde As Date = CDate(lTodasSituacoes.Item(key)(1))
                            If dataEstipulada > desde Then
                                verificaMatriculaAtual = True
                            End If
                        End If
                    End If
                    ' Transition codes 5, 4, 2, 3 and 9 put the same label in all four cells. Any
                    ' other code, or a situation dated on or after periodo.Fim, falls through to
                    ' the proposal branch.
                    If idTrans = 5 AndAlso verificaMatriculaAtual Then
                        ditchp1 = "NF"
                        ditchp2 = "NF"
                        ditchp3 = "NF"
                        ditchp4 = "NF"
                    ElseIf idTrans = 4 AndAlso verificaMatriculaAtual Then
                        ditchp1 = "EF"
                        ditchp2 = "EF"
                        ditchp3 = "EF"
                        ditchp4 = "EF"
                    ElseIf idTrans = 2 AndAlso verificaMatriculaAtual Then
                        ditchp1 = "AM"
                        ditchp2 = "AM"
                        ditchp3 = "AM"
                        ditchp4 = "AM"
                    ElseIf idTrans = 3 AndAlso verificaMatriculaAtual Then
                        ditchp1 = "TR"
                        ditchp2 = "TR"
                        ditchp3 = "TR"
                        ditchp4 = "TR"
                    ElseIf idTrans = 9 AndAlso verificaMatriculaAtual Then
                        ditchp1 = "AS"
                        ditchp2 = "AS"
                        ditchp3 = "AS"
                        ditchp4 = "AS"

                    Else

                        ' Only the first proposal for this enrolment in the discipline's matrix is
                        ' used. With no proposal, the cells keep their defaults.
                        Dim proposta = propostasAnuaisSemestres.Item(rowTurma.FK_MatrizCurricular).FirstOrDefault(Function(x) x.IdMatricula = _alunoAtual)
                        If proposta IsNot Nothing Then
                            ' Maps PeriodoClassico to the final grade (NotaAvaliacao). When a
                            ' period appears twice, the first evaluation wins. Later moments read
                            ' earlier periods' grades from this map.
                            Dim notasPeriodos As New Dictionary(Of Integer, String)
                            If proposta.Avaliacoes IsNot Nothing Then
                                For Each nota In proposta.Avaliacoes
                                    If notasPeriodos.ContainsKey(nota.Periodo.PeriodoClassico) Then
                                    Else
                                        notasPeriodos(nota.Periodo.PeriodoClassico) = nota.NotaAvaliacao
                                    End If
                                Next
                            End If
                            ' Moments are visited in the order GetAllMomentos returns them. A
                            ' later moment rewrites earlier cells with final grades, so if a
                            ' Periodo1 moment came after it, cell 1 would revert to the Periodo1
                            ' proposal.
                            For Each momento In lstMomentos
                                ' devePreencher compares PeriodoClassico values, so moments after
                                ' the selected period fill nothing, except Periodo1, which always
                                ' sets cell 1. For example, selecting Periodo2 in a Semestral
                                ' class fills cells 1 and 2 and leaves cell 3 at its default.
                                Dim devePreencher As Boolean = momento.PeriodoClassico <= periodo.PeriodoClassico
                                ' The proposal for this moment is matched by Periodo.Id. With no
                                ' match, notaProposta is empty.
                                Dim pAval = proposta.Avaliacoes?.FirstOrDefault(Function(k) k.Periodo.Id = momento.Id)
                                Dim notaProposta As String = If(pAval IsNot Nothing, pAval.NotaProposta, "")

                                ' Trimestral: Periodo1 puts its proposal in cell 1. Periodo3, once
                                ' reached, puts the Periodo1 final grade in cell 1 and its own
                                ' proposal in cell 2. Other moments change nothing in this layout.
                                If tipoPeriodo = IdentOrmModel.Organizacao.TipoOrganizacao.Trimestral Then
                                    If momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1 Then
                                        ditchp1 = notaProposta
                                    ElseIf momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo3 AndAlso devePreencher Then
                                        ditchp1 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1)
                                        ditchp2 = notaProposta
                                    End If
                                ElseIf tipoPeriodo = IdentOrmModel.Organizacao.TipoOrganizacao.Semestral Then
                                    ' Semestral: Periodo2 moves the Periodo1 final grade into cell
                                    ' 1 and puts its proposal in cell 2. Periodo3 also puts the
                                    ' Periodo2 final grade in cell 2 and its own proposal in cell
                                    ' 3.
                                    If momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1 Then
                                        ditchp1 = notaProposta
                                    ElseIf momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo2 AndAlso devePreencher Then
                                        ditchp1 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1)
                                        ditchp2 = notaProposta
                                    End If
                                    If momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo3 AndAlso devePreencher Then
                                        ditchp1 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1)
                                        ditchp2 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo2)
                                        ditchp3 = notaProposta

                                    End If
                                ElseIf tipoPeriodo = IdentOrmModel.Organizacao.TipoOrganizacao.Quadrimestral Then
                                    ' Quadrimestral: Periodo1 and Periodo2 behave as in the
                                    ' Semestral layout.
                                    If momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1 Then
                                        ditchp1 = notaProposta
                                    ElseIf momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo2 AndAlso devePreencher Then
                                        ditchp1 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1)
                                        ditchp2 = notaProposta
                                    End If
                                    ' The Periodo_Anual moment fills cells 1 to 3 only when the
                                    ' selected period is Periodo_Anual or Periodo3. Cell 3 gets
                                    ' the grade stored under classic period 0 when Periodo3 is
                                    ' selected, and this moment's proposal otherwise.
                                    If momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo_Anual AndAlso periodo.PeriodoClassico.IsIn(New Integer() {IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo_Anual, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo3}) Then
                                        ditchp1 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1)
                                        ditchp2 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo2)
                                        ditchp3 = If(periodo.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo3, DaNotaNoPeriodo(notasPeriodos, 0), notaProposta)

                                    End If
                                    ' Periodo3 puts the final grades for Periodo1, Periodo2 and
                                    ' key 0 in cells 1 to 3 and its own proposal in cell 4.
                                    If momento.PeriodoClassico = IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo3 AndAlso devePreencher Then
                                        ditchp1 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo1)
                                        ditchp2 = DaNotaNoPeriodo(notasPeriodos, IdentOrmModel.OrganizacaoPeriodo.Periodos.Periodo2)
                                        ditchp3 = DaNotaNoPeriodo(notasPeriodos, 0)
                                        ditchp4 = notaProposta
                                    End If
                                End If

                                ' Builds the legend shared by all students and disciplines. Each
                                ' distinct non-numeric proposal code is recorded once and appended
                                ' as "code - description; " when both parts are non-blank. A code
                                ' first seen without a description is never described later. An
                                ' empty proposal is not numeric, so "" is recorded too, and
                                ' AndAlso stops pAval from being read when it is Nothing.
                                If Not IsNumeric(notaProposta) Then
                                    If listDistinctNotasProposta.Contains(notaProposta) Then
                                    Else
                                        If Not String.IsNullOrWhiteSpace(notaProposta) AndAlso Not String.IsNullOrWhiteSpace(pAval.NotaPropostaDescricao) Then
                                            acrescentaDescricao = acrescentaDescricao & notaProposta & " - " & pAval.NotaPropostaDescricao & "; "
                                        End If
                                        listDistinctNotasProposta.Add(notaProposta)
                                    End If
                                End If
                            Next
                            ' Enrolments not subject to evaluation get blank cells whatever
                            ' proposals were found. Situation labels chosen above are not reached
                            ' by this branch.
                            If situMat <> "" Then
                                ditchp1 = ""
                                ditchp2 = ""
                                ditchp3 = ""
                                ditchp4 = ""
                            End If
                        End If
                    End If
                    ' Four values per discipline, in the same order as that discipline's Discp
                    ' columns.
                    valoresAluno.Add(ditchp1)
                    valoresAluno.Add(ditchp2)
                    valoresAluno.Add(ditchp3)
                    valoresAluno.Add(ditchp4)
                Next
                ' If DataSituacao cannot be read, a fixed default date is used.
                Dim dateSit As Date = row.Try("DataSituacao", New Date(1900, 1, 1))
                Dim descSit As String = ""
                Dim idsit As Integer = CInt(row.Item("IDSituacao"))
                ' Any enrolment situation other than id 1 is shown as "abbreviation - date".
                ' Unless Periodo3 is selected, a situation dated after periodo.Fim is hidden. A
                ' not-evaluated motive replaces the text in every case.
                If idsit <> 1 Then
                    descSit = tableSitMat(idsit).Abreviatura & " - " & dateSit
                End If

                If IsDate(dateSit) Then
                    If Not verificaDatas AndAlso dataEstipulada < dateSit Then
                        descSit = ""
                    End If
                End If
                If situMat <> "" Then
                    descSit = situMat
                End If

                ' The last three values fill Averbamentos, Num_Processo and Alineas, which is left
                ' blank here.
                valoresAluno.Add(descSit)
                valoresAluno.Add(aluno.NumeroProcesso.ToString)
                valoresAluno.Add("")
                tableDados.Rows.Add(valoresAluno.ToArray)
            End If
        Next
        tableDados.AcceptChanges()

        ' The legend built over the whole table goes into Alineas of the first row only. That row
        ' is taken before sorting, so after sorting it may sit elsewhere in the table.
        If tableDados.Rows.Count > 0 Then
            Dim dr = tableDados(0)
            dr("Alineas") = acrescentaDescricao
            dr.AcceptChanges()
        End If

        ' The sort column is Nome when ordenarAlfa is set, otherwise Num_Processo or Num_Matricula
        ' depending on ordemProcesso. The chosen name and True are passed to SortDT.
        Dim ordem As String = "Nome"
        If Not ordenarAlfa Then
            ordem = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        End If

        Return TalroZo.GLOBAL_.UtilService.SortDT(Of Integer)(tableDados, ordem, True)

    End Function

    ''' <summary>
    ''' Returns the grade stored for a classic-period key. It returns an empty string when the map
    ''' is Nothing, empty or lacks the key, so callers can write the result straight into a cell.
    ''' </summary>
    Private Shared Function DaNotaNoPeriodo(notas As Dictionary(Of Integer, String), idPeriodo As Integer) As String
        If notas IsNot Nothing AndAlso notas.Any AndAlso notas.ContainsKey(idPeriodo) Then
            Return notas(idPeriodo)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Builds one NotasPropostas per enrolment from the class data returned by
    ''' GetDadosAlunosMapaA01C. Disciplines form the outer loop and students the inner one, so each
    ''' student's ListaDePropostas is grouped by discipline and, within that, by moment. An
    ''' enrolment with no proposal in a discipline gets no entries for it, and one with no proposal
    ''' anywhere is absent from the result.
    ''' </summary>
    Public Shared Function ImprimeA01C(pkTurma As Integer, periodo As InovarDal.IdentOrmModel.OrganizacaoPeriodo, lDisciplinas As List(Of DALDTOs.DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, nomeAbreviado As Boolean) As List(Of EnsinoSecundario.ImpressoesService.NotasPropostas)

        Dim _impressoesService = New EnsinoSecundario.ImpressoesService
        Dim _d As New Dictionary(Of Integer, EnsinoSecundario.ImpressoesService.NotasPropostas)
        Dim _dtTurma = _impressoesService.GetDadosAlunosMapaA01C(pkTurma)

        Dim utils As New TalroZo.GLOBAL_.UtilService
        Dim _mService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim _mServiceSec As New EnsinoSecundario.MatriculasService

        Dim _tService = New EnsinoBasico.TurmaServiceNovoLayout

        Dim listDistinctNotasProposta As New List(Of String)
        Dim acrescentaDescricao As String = ""

        Dim lNotasPorDisciplina As New List(Of EnsinoSecundario.ImpressoesService.NotasPropostas)

        'Dados dos Momentos de avaliação da turma
        Dim configMomentos As DataStructRegular.ConfigTurmaAvaliacaoSemestres = MomentosAvaliacaoHelper.GetConfigSeUsaSemestres(pkTurma, AppItem.Pauta)
        ' Intercalar periods are dropped and the rest are ordered by Inicio. Each period's 1-based
        ' position in lsMom1 becomes the reported Periodo and the index passed to the legacy
        ' calculator.
        Dim periodos = configMomentos.Periodos

        'Meses apenas, exclui duplos de intercalares
        Dim lPeriodosSorted = periodos.FindAll(Function(x) x.Intercalar = False)
        'Sorted list
        Dim lsMom1 = lPeriodosSorted.OrderBy(Function(x) x.Inicio).ToList

        Dim intercalares = configMomentos.ConfigExtra
        ' Returns true only when ConfigExtra has an entry for the period with
        ' BloquearPropostasData set and the current time is past that date. Locked moments report
        ' the stored criterion grade instead of a new calculation.
        Dim blockLockFunc =
            Function(p As Integer)
                If intercalares Is Nothing Then Return False
                Dim somePeriod = intercalares.Find(Function(b) b.IdPeriodo = p)
                If somePeriod Is Nothing Then Return False
                If somePeriod.BloquearPropostasData IsNot Nothing Then
                    Return Now > somePeriod.BloquearPropostasData.Value
                End If
                Return False
            End Function

        Dim _turma = New InovarDal.DALENSINOBASICO.Turma(pkTurma)
        Dim ehProfissional = {14, 15, 16}.Contains(_turma.Fk_Ano)

        'Verifica se o aluno tem situação de matricula anterior à data do periodo selecionado
        '------------------------------------------------------------------------------------
        Dim dataEstipulada As Date = periodo.Fim

        ' Enrolment ids come from the class data table. The situation lookup uses the same
        ' "matricula#oferta" keys as ImprimeA01B.
        Dim lIdsMatricula = _dtTurma.Distinct(Of Integer)("PK_Matricula").ToList
        Dim ofertas As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList
        Dim matriz As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList

        Dim lTodasSituacoes = _mService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lIdsMatricula, matriz, 1)

        Dim hashSituacao = EnsinoBasico.UtilService.HashSituacao(_dtTurma.Distinct(Of Integer)("IDSituacao"))

        Dim totalMatriculasProcessadas As New List(Of Integer)

        ' This flag picks the criteria engine for the whole call. Each discipline creates only one
        ' of prpServ or notaServ, and the same flag later decides which one is called, so both
        ' uses must stay in step.
        Dim mostraCriterios = TalroZo.CriteriosV2.Service.TemCriteriosConfigurados(pkTurma, configMomentos.IdOrganizacao, AppItem.Pauta)

        For Each rowTurma In lDisciplinas
            Dim tipodisc = (New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, rowTurma.FK_MatrizCurricular)).Fk_TipoDisciplina

            Dim notaServ As TalroZo.PropostaNotaCriteriosDeAvaliacao.Service = Nothing
            Dim prpServ As TalroZo.CriteriosV2.PropostasService = Nothing

            'Se estiver a usar criterios V2
            If mostraCriterios Then
                'Inicializa o serviço de calculo de notas por critérios
                Dim avaliacoes As List(Of IdentOrmModel.CriteriosAvalV2Avaliacao) = DataAcessFactorys.CriteriosV2Factory.GetAvaliacoes(pkTurma, 2,
                     rowTurma.PK_Disciplina, rowTurma.FK_GrupoOpcaoDisciplinar, tipodisc, 0, Nothing)
                prpServ = New CriteriosV2.PropostasService(pkTurma, rowTurma.PK_Disciplina, 0, tipodisc, rowTurma.FK_GrupoOpcaoDisciplinar,
                       anoLectivo, New List(Of Integer), lsMom1, configMomentos.IdOrganizacao, _turma.Fk_Ano, avaliacoes, AppItem.Pauta)

            Else
                'Inicializa o serviço de calculo de notas por critérios
                notaServ = New TalroZo.PropostaNotaCriteriosDeAvaliacao.Service(pkTurma, rowTurma.PK_Disciplina, 0, tipodisc,
                                                                                               rowTurma.FK_GrupoOpcaoDisciplinar,
                                                                                               anoLectivo, New List(Of Integer), AppItem.Pauta)
            End If
            ' Proposals are fetched for this discipline, option group and type over the sorted
            ' moments. propostasDict keeps the first proposal for each enrolment.
            Dim allPropostas As List(Of DTOAlunoPropostaAvaliacao) = AvaliacaoPropostasService.GetPropostas(False, pkTurma, New List(Of Integer),
                rowTurma.PK_Disciplina, rowTurma.FK_GrupoOpcaoDisciplinar, tipodisc, lsMom1, "", "")

            Dim propostasDict As Dictionary(Of Integer, DTOAlunoPropostaAvaliacao) = allPropostas.GroupBy(Function(x) x.IdMatricula).ToDictionary(Of Integer,
            DTOAlunoPropostaAvaliacao)(Function(x) x.Key, Function(z) z.First)

            For Each row As DataRow In _dtTurma.Rows
                Dim _alunoAtual = CInt(row.Item("PK_Matricula"))
                Dim idNivel = row.Try("IDNivel", 0)
                Dim aluno As Integer = row.Try("IDAluno", 0)
                Dim numProc As Integer = row.Try("NumeroProcesso", 0)
                Dim nomeAluno As String = row.Try("NomeAluno", "")

                Dim notasPorDisciplina = New EnsinoSecundario.ImpressoesService.NotasPropostas

                ' The number follows the same rules as in ImprimeA01B: the class order number,
                ' then the other class's Numeracao, then the process number when ordemProcesso is
                ' set.
                Dim lineNrMatricula As Integer = utils.TryGetValue(Of Integer)(row.Item("NumeroOrdem"), 0)

                Dim idTurmaNaMatricula = utils.TryGetValue(Of Integer)(row.Item("TurmaNaMatricula"), 0)
                If pkTurma <> idTurmaNaMatricula Then
                    lineNrMatricula = DB.Select(MatriculaSecundarioExtra.Columns.Numeracao).From(MatriculaSecundarioExtra.Schema).
                        Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(_alunoAtual).
                        And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)
                End If

                If ordemProcesso = True Then
                    lineNrMatricula = numProc
                End If

                notasPorDisciplina.NumeroMatricula = If(lineNrMatricula = 0, "", lineNrMatricula.ToString)
                ' A process number of 0 prints as blank.
                notasPorDisciplina.NumeroProcesso = If(numProc = 0, "", numProc.ToString)
                notasPorDisciplina.NomeAluno = If(nomeAbreviado, utils.ReduzNomeEColocaPriLetraMaiuscula(nomeAluno), nomeAluno)

                Dim situMat As String = ""

                If utils.TryGetValue(Of Boolean)(row.Item("NaoAvaliacao"), False) = True Then
                    Dim idNaoAval = utils.TryGetValue(Of Integer)(row.Item("IDNaoAval"), 0)
                    Dim nomNaoAval = New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(idNaoAval)
                    situMat = nomNaoAval.Motivo
                End If

                Dim idTrans As Integer = 0
                Dim verificaMatriculaAtual As Boolean = False

                ' Same lookup as in ImprimeA01B, but finding an entry does not reset anything
                ' here. Values stay "--" unless a label or a matching evaluation fills them.
                Dim key As String = _alunoAtual & "#" & rowTurma.FK_OfertaCurricular
                If lTodasSituacoes.ContainsKey(key) Then
                    idTrans = CInt(lTodasSituacoes.Item(key)(0))

                    If IsDate(lTodasSituacoes.Item(key)(1)) Then
                        Dim desde As Date = CDate(lTodasSituacoes.Item(key)(1))
                        If dataEstipulada > desde Then
                            verificaMatriculaAtual = True
                        End If
                    End If
                End If

                ' Students without a proposal in this discipline are skipped, so they get no
                ' Proposta entries for it.
                If Not propostasDict.ContainsKey(_alunoAtual) Then
                    Continue For
                End If
                Dim proposta = propostasDict.Item(_alunoAtual)

                Dim mom As Integer = 0
                ' mom counts moments from 1 in Inicio order. It becomes np.Periodo and the index
                ' given to the legacy calculator.
                For Each momento In lsMom1

                    mom += 1
                    Dim tpp1 = "--"
                    Dim tpp2 = "--"
                    Dim tpp3 = "--"

                    ' Code 5 labels all three values whatever the situation date. Codes 4, 2, 3
                    ' and 9 need the situation to be dated before periodo.Fim, as in ImprimeA01B.
                    If idTrans = 5 Then
                        tpp2 = "NF"
                        tpp3 = "NF"
                        tpp1 = "NF"
                    ElseIf idTrans = 4 AndAlso verificaMatriculaAtual Then
                        tpp2 = "EF"
                        tpp3 = "EF"
                        tpp1 = "EF"
                    ElseIf idTrans = 2 AndAlso verificaMatriculaAtual Then
                        tpp2 = "AM"
                        tpp3 = "AM"
                        tpp1 = "AM"
                    ElseIf idTrans = 3 AndAlso verificaMatriculaAtual Then
                        tpp2 = "TR"
                        tpp3 = "TR"
                        tpp1 = "TR"
                    ElseIf idTrans = 9 AndAlso verificaMatriculaAtual Then
                        tpp2 = "AS"
                        tpp3 = "AS"
                        tpp1 = "AS"
                    Else

                        ' The evaluation is matched by period Id, and with no match all three
                        ' values stay "--". tpp1 is the stored criterion grade, tpp2 the teacher's
                        ' proposal and tpp3 the final grade.
                        Dim pAval = proposta.Avaliacoes.Find(Function(k) k.Periodo.Id = momento.Id)

                        If pAval IsNot Nothing Then
                            tpp1 = pAval.NotaCriterio
                            tpp2 = pAval.NotaProposta
                            tpp3 = pAval.NotaAvaliacao

                            ' Records each distinct non-numeric teacher proposal once in the
                            ' legend. Unlike ImprimeA01B, the description is appended even when it
                            ' is blank.
                            If Not IsNumeric(tpp2) Then
                                If listDistinctNotasProposta.Contains(tpp2) Then
                                Else
                                    acrescentaDescricao = acrescentaDescricao & tpp2 & " - " & pAval.NotaPropostaDescricao & "; "
                                    listDistinctNotasProposta.Add(tpp2)
                                End If
                            End If
                        End If
                    End If

                    ' Enrolments not subject to evaluation lose the teacher and final values. tpp1
                    ' is kept and can still be used as the locked-moment fallback below.
                    If situMat <> "" Then
                        tpp2 = "--"
                        tpp3 = "--"
                    End If

                    Dim strNotaPropostaCriterios = ""

                    ' The criterion grade is calculated for every moment, locked or not. The V2
                    ' service uses student id, moment id and level; the legacy service uses
                    ' process number and moment position.
                    If mostraCriterios Then
                        strNotaPropostaCriterios = prpServ.CalculaNota(aluno, momento.Id, True, idNivel).Nota
                    Else
                        strNotaPropostaCriterios = notaServ.CalculaNota(numProc, mom).Nota
                    End If

                    Dim np As New EnsinoSecundario.ImpressoesService.NotasPropostas.Proposta
                    np.Disciplina = rowTurma.Disciplina
                    ' Unlocked moments show the newly calculated grade. Locked moments show the
                    ' stored NotaCriterio, with an empty value shown as "--"; for example, a
                    ' moment past its lock date whose stored criterion is "" reports "--".
                    np.PropostaCriterio = If(Not blockLockFunc(momento.Id), strNotaPropostaCriterios, If(tpp1 = "", "--", tpp1))
                    np.PropostaProfessor = tpp2
                    np.Nota = tpp3
                    np.Periodo = mom
                    notasPorDisciplina.ListaDePropostas.Add(np)

                Next
                ' The first discipline creates the student's entry, and later disciplines append
                ' their Propostas to it, so each enrolment appears once in the result.
                If _d.ContainsKey(_alunoAtual) Then
                    _d(_alunoAtual).ListaDePropostas.AddRange(notasPorDisciplina.ListaDePropostas)
                Else
                    _d.Add(_alunoAtual, notasPorDisciplina)
                End If

            Next
        Next
        Return _d.Values.Select(Function(x) x).ToList()


    End Function

End Class
End Namespace
