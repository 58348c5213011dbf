' Builds grade-sheet DataTables for one class and one evaluation moment taken from the class
' configuration. Each row is one enrolment: order number and name, a block of absence, grade and
' positive-flag cells per discipline, then final situation, process number, legend cells and full
' name. Each public function creates the layout with GetDatatableStructure, rebinds the moment to
' the configured period and reads enrolments up to its end. It then loads discipline situations,
' absences and grades in bulk and loops enrolments and disciplines, appending values in column
' order. Legends, optional blanking of Averbamentos and sorting follow.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace Semestres.Relatorios
''' <summary>
''' All members are Shared and the class keeps no fields; every call creates its own services and
''' collections, so calls share no state.
''' </summary>
Public Class EB031



    ''' <summary>
    ''' Returns the sheet for momentoAtivo with an alinea column per discipline. comFaltasTotais
    ''' renames the second absence column to FT and the grade column to NV, and writes raw counts.
    ''' momentoAtivo must not be Nothing, because its Id is read before the lookup. When that Id is
    ''' not among the configured periods, the empty table with all its columns is returned.
    ''' </summary>
    Public Shared Function Listar(pkTurma As Integer, momentoAtivo As IdentOrmModel.OrganizacaoPeriodo, lDisciplinas As IEnumerable(Of TalroZo.DALDTOs.DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, dadosTrancados As Boolean, acores As Boolean, notasEAlineas As Boolean, formatoNome As FormatoNomeAluno, preencherAverbamentos As Boolean, notasInternas As Boolean, comFaltasTotais As Boolean) As DataTable
        ' With comAlinea True each discipline gets five columns, so two disciplines give 2 + 2×5 +
        ' 5 = 17 columns; every row built below must supply exactly that many values in that
        ' order.
        Dim dtEstrutura As DataTable = GetDatatableStructure(lDisciplinas, comFaltasTotais, True, If(comFaltasTotais, "NV", "CF"))

        ' Services are created per call; the EnsinoBasico.UtilService instance is needed only for
        ' the averbamento rewrite, since its other members are called through the type.
        Dim uService As New TalroZo.GLOBAL_.UtilService
        Dim mService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim fService As New EnsinoBasico.FaltasServiceNovoLayout
        Dim ebService As New EnsinoBasico.UtilService
        Dim matriculaSrv As New EnsinoBasico.MatriculaService

        'Alíneas
        Dim alineas As New List(Of String)

        'Lista de legendas
        Dim legendas As New Dictionary(Of String, Integer)

        Dim msg_excecao As String = ""
        ' Situation ids whose legend was already written; the check near the end of the loop uses
        ' it so the dated-situation legend is added once per id.
        Dim lSituacoesAExibir As New List(Of Integer)
        Dim response As String = ""

        '-------------------------------------------------
        Dim dtDadosTurma = New DadosExtraTurmaService
        ' The class configuration supplies Periodos and IdOrganizacao; every date used below comes
        ' from it.
        Dim config = dtDadosTurma.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)

        ' Only non-intercalar periods are used to find the next period and, when needed, the
        ' earliest start of the absence window.
        Dim periodos As List(Of IdentOrmModel.OrganizacaoPeriodo) = config.Periodos.FindAll(Function(x) Not x.Intercalar)

        ' Rebinding to the configured instance means the caller's object contributes only its Id;
        ' its dates are replaced by the configured ones.
        momentoAtivo = config.Periodos.FirstOrDefault(Function(x) x.Id = momentoAtivo.Id)

        '---------------------------------------

        If momentoAtivo Is Nothing Then Return dtEstrutura

        Dim TermoAtual_DataInicio As DateTime = momentoAtivo.Inicio
        Dim TermoAtual_DataFim As DateTime = momentoAtivo.Fim


        ' pent2 is the start of the absence window passed to DaListaNumeroFaltasPorPeriodo; the
        ' window ends at the active moment's end.
        Dim pent2 As DateTime = TermoAtual_DataInicio

        ' Find returns the first match in list order, so when several periods start later, the
        ' list order decides which one counts as next.
        Dim periodoSeguinte As IdentOrmModel.OrganizacaoPeriodo = periodos.Find(Function(x) x.Inicio > momentoAtivo.Inicio)
        ' For the last period there is no later one, so the active moment's own end becomes the
        ' cutoff for situation 4 and for the retained-for-absences check.
        Dim dataInicioPeriodoSeguinte As DateTime = If(periodoSeguinte IsNot Nothing, periodoSeguinte.Inicio, momentoAtivo.Fim)
        ' isSemestre holds when PeriodoClassico is 3; it controls how situation 4 is dated and
        ' whether an alinea or mention fills an empty final situation.
        Dim isSemestre = momentoAtivo.PeriodoClassico = 3
        ' When this organisation flag is False, absences are counted from the earliest
        ' non-intercalar start instead of the active moment's start. Example: periods start on day
        ' 1 and day 150 and the active one is the second; False gives a window from day 1, True
        ' from day 150.
        Dim totalFaltasCalculadasEntrePeriodos = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(config.IdOrganizacao)
        ' Pent2 não é o ínicio, é o 1º dia de aulas que se tiver.. por isso filtra-se os periodos sequencial
        'Mas se o periodo contar as faltas dadas , temos de "desfazer a regra"

        If (Not totalFaltasCalculadasEntrePeriodos) Then
            pent2 = periodos.Min(Function(x) x.Inicio)
        End If
        '-------------------------------------------------------------------------------------------------------
        'Criar dicionário de dados
        Dim matriculasPorAcores As New Dictionary(Of String, String)
        ' Keys are column expressions and values their aliases; the keys are reused verbatim in
        ' GROUP BY, so every plain column selected is also grouped and duplicate rows of one
        ' enrolment collapse to one.
        matriculasPorAcores(Matricula.Columns.Pk_Matricula) = "PK_Matricula"
        matriculasPorAcores(Matricula.Columns.Fk_Aluno) = "IDAluno"
        matriculasPorAcores(Matricula.Columns.NumeroOrdemTurma) = "NumeroOrdem" 'NÚMERO DE ORDEM NA TURMA
        matriculasPorAcores(Matricula.Columns.Fk_Nivel) = "IDNivel"
        matriculasPorAcores(Matricula.Columns.Fk_AnoNaTurma) = "IDAnoNaTurma"
        matriculasPorAcores(Matricula.Columns.NaoSujeitoAvaliacao) = "NaoAvaliacao"
        matriculasPorAcores(Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao) = "IDNaoAval"
        matriculasPorAcores(Matricula.Columns.Fk_AlineaAverbamento) = "IDAlineaAverbamento"
        ' The ISNULL expression is both selected and grouped, so PIEF reads 0 when the column is
        ' null.
        matriculasPorAcores("ISNULL(" + Matricula.Columns.AlunoPIEF + ", 0)") = "PIEF"
        matriculasPorAcores(Matricula.Columns.DataConclusaoPIEF) = "DataConclusaoPIEF"

        '---------------------------------------------------------------------------------------------------------
        'Obter Alunos e Matrículas Válidos
        Dim dtMatriculas As DataTable
        'Nota: Montagem da SQL Statement
        '' - Contornar problema de existirem registos de Matrícula com a mesma Data de Situação de Matrícula
        dtMatriculas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
            DB.Select("MIN(" + Matricula.Columns.Fk_SituacaoDaMatricula + ") IDSituacao", "MAX(" + Matricula.Columns.DataSituacaoDaMatricula + ") DataSituacao", String.Join(", ", matriculasPorAcores.Select(Function(x) x.Key + " " + x.Value))).From(Matricula.Schema).BuildSqlStatement() +
            " WHERE " + Matricula.Columns.Fk_Turma + " = @pkTurma AND " + uService.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo") +
            " GROUP BY " + String.Join(", ", matriculasPorAcores.Keys), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataTermo", TermoAtual_DataFim))
        ' dtMatriculas holds one row per distinct grouping of the columns above, for this class
        ' and an enrolment date up to the moment's end. IDSituacao and DataSituacao are aggregated
        ' independently: the lowest situation id and the latest situation date of the group.
        Dim lMatriculas = DataTables.Distinct(dtMatriculas, "PK_Matricula")

        ' Discipline ids, including any 0 entries, go to the absence query; offer ids go to the
        ' per-discipline situation lookup.
        Dim lOCurriculares = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList

        Dim lOfertas = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList

        ' hAlunos is indexed with row.Item("IDAluno") for each enrolment, so the student of every
        ' enrolment row must be a key here.
        Dim hAlunos = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(dtMatriculas, "IDAluno"))

        'VAMOS BUSCAR AS SITUACOES A DISCIPLINAS
        Dim dicMulti = mService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertas, 1)

        'TODAS AS FALTAS 
        Dim ddFaltas As DataTable = fService.DaListaNumeroFaltasPorPeriodo(lMatriculas, pent2, TermoAtual_DataFim, lOCurriculares, momentoAtivo.PeriodoClassico, False, False)

        'Nota Final
        Dim nfVal As ImpressoesPautasAvaliacaoHelper = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas.ToList, lMatriculas.ToList, momentoAtivo.Id, anoLectivo, Nothing)

        'SITUAÇÃO FINAL DA TURMA
        Dim h_situacoesFinais = EnsinoBasico.UtilService.HashSituacao(DataTables.Distinct(dtMatriculas, "IDSituacao"))

        ' Pairs of enrolment and discipline with a curricular addition; an articulated-teaching
        ' discipline is treated as not attended unless its pair exists here.
        Dim adicaoCurricularMatricula = (New EnsinoBasico.MatriculaService()).GetAdicaoCurricular(pkTurma)

        Dim idnivel = (New EnsinoBasico.TurmaService()).DaIDNivelEnsinoPelaTurma(pkTurma)

        ' Looked up with the literal 1 as school key; only its VerificaRF flag is read, in the
        ' situation 4 branch.
        Dim configEscola As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
        'Se estiver para esconder dados trancados, substituir o valor do grau pelo estado 
        Dim tranc = If(dadosTrancados, "--", "")
        ' Formatted names read below with dtAluno.Pk_IdentAluno, so that id must match the key
        ' used in hAlunos.
        Dim hashNomeAluno = GLOBAL_.AlunoService.GetNomeAlunoFormatado(hAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
        ''' Ciclo das Matrículas
        For Each row As DataRow In dtMatriculas.Rows

            ' Enrolments for which the PIEF check returns False produce no row; a missing PIEF
            ' reads False and a missing conclusion date uses the fallback date shown. The moment's
            ' start is passed here.
            If (Not matriculaSrv.VerificaSeAlunoPIEFDeveAparecerNaPauta(row.Try(Of Boolean)("PIEF", False), row.Try(Of Date)("DataConclusaoPIEF", New DateTime(1900, 1, 1)), TermoAtual_DataInicio)) Then

                Continue For
            End If

            Dim dataSituacao = row.Try(Of Date)("DataSituacao", New DateTime(1900, 1, 1))
            Dim situacao = row.Try("IDSituacao", 0)

            ' Situation 11 is dropped only when its date is strictly before the moment's end date;
            ' on or after that date the enrolment is listed.
            If situacao = 11 AndAlso dataSituacao.Date < TermoAtual_DataFim.Date Then
                Continue For
                'VAMOS SEGUIF A PROXIMA MATRICULA
            End If


            Dim pk_matricula As Integer = row.Item("PK_Matricula")
            ' Zero when the column is null; a positive id later makes the alinea value the final
            ' situation when no other one was written.
            Dim idNaoAvaliacao = row.Try("IDAlineaAverbamento", 0)

            'Verificar se o aluno está matriculado compreendido em Período Interrúpto (True) - Nome, Número e estado "Interrupto"
            Dim matriculadoEmPeriodoInterrupto As Boolean = MomentosAvaliacaoHelper.IsMomentoAbrangidoPelaDataMatricula(pk_matricula, periodos, momentoAtivo)

            'DADOS IDENTIFICAÇÃO DO ALUNO
            Dim dtAluno = hAlunos.Item(row.Item("IDAluno"))
            ' Values are added in the exact order of the GetDatatableStructure columns, because
            ' Rows.Add fills by position: a missing value shifts every later cell, an extra one
            ' makes Add throw. Integers added to this list are stored as text and the Integer
            ' column Positiva converts them back.
            Dim listDadosAluno = New List(Of String)
            Dim nrOrdem As String = row.Try(Of String)("NumeroOrdem", "0")
            If ordemProcesso Then
                nrOrdem = dtAluno.NumeroProcesso
            End If
            ' An order number of "0", or a missing one, is shown as tranc, which is "--" when
            ' dadosTrancados is set and empty otherwise.
            listDadosAluno.Add(If(nrOrdem = "0", tranc, nrOrdem))
            listDadosAluno.Add(hashNomeAluno.Item(dtAluno.Pk_IdentAluno))

            Dim motivoNaoAval As String = ""
            ' A non-empty motivoNaoAval later blanks every grade cell of the row and replaces the
            ' final situation, while absence counts stay.
            If uService.TryGetValue(Of Boolean)(row.Item("NaoAvaliacao"), False) Then
                Dim nAval = New MotivoNaoSujeitoAvaliacao(uService.TryGetValue(Of Integer)(row.Item("IDNaoAval"), 0))
                motivoNaoAval = nAval.Motivo
            End If


            ' True when the situation date is valid and falls after the next period's start; with
            ' the next period on day 150, a situation dated day 160 sets it.
            Dim AlunoRegularMesmoRetidoFaltas = uService.EData(dataSituacao) AndAlso dataSituacao.Date > dataInicioPeriodoSeguinte
            ' The flag matters only in the NF branch: NF survives when the enrolment covers the
            ' moment and the situation is 1, 6 or 8 or dated after the next period's start;
            ' otherwise cf becomes tranc.
            Dim considerarFaltasAluno As Boolean = Not Lists.IsIn(situacao, {1, 6, 8}) AndAlso Not AlunoRegularMesmoRetidoFaltas


            ''' DADOS POR DISCIPLINA
            For Each Disciplina In lDisciplinas


                ' A discipline entry with id 0 gets a placeholder block of five values, with -1 as
                ' Positiva, keeping the later disciplines aligned with their columns.
                If Disciplina.PK_Disciplina = 0 Then
                    listDadosAluno.AddRange(New String() {tranc, tranc, tranc, "-1", tranc})
                    Continue For
                End If

                '-------------------------------------------------------------------------------------------------------------------------------------------
                '''' ITERAR POR DISCIPLINA
                Dim cf As String = tranc
                ' Defaults kept when nothing is found: counts 0, shown as tranc unless
                ' comFaltasTotais, grade and alinea tranc, and Positiva -1.
                Dim faltasJ As Integer = 0
                Dim faltasI As Integer = 0
                Dim outrasFaltasMomentoFaltaAcumulada As Integer = 0
                Dim idSituacao As Integer = 0
                Dim alinea As String = tranc
                Dim positiva As Integer = -1

                ' Same "matricula#oferta" form that dicMulti is keyed by; the first element of its
                ' value is the enrolment's situation in that offer, and 0 is used when the key is
                ' absent.
                Dim key As String = pk_matricula & "#" & Disciplina.FK_OfertaCurricular

                'GET SITUACAO MATRICULA NESTA DISCIPLINA ACTUAL
                If (dicMulti.ContainsKey(key)) Then
                    idSituacao = CInt(dicMulti(key)(0))
                End If

                ' Matched on enrolment and discipline id, not on the offer used for the situation
                ' key.
                Dim temAdicaoCurricular As Boolean = adicaoCurricularMatricula.Exists(Function(x) x.PK_Matricula = pk_matricula AndAlso x.PK_Disciplina = Disciplina.PK_Disciplina)

                ' Situation 5 in the discipline, or an articulated discipline without a curricular
                ' addition, skips absences and grades. The NF legend and id 5 are recorded even
                ' when cf ends as tranc.
                If idSituacao = 5 OrElse (Not temAdicaoCurricular AndAlso Disciplina.EnsinoArticulado) Then
                    cf = If(matriculadoEmPeriodoInterrupto, "NF", tranc)
                    If considerarFaltasAluno Then
                        cf = tranc
                    End If

                    lSituacoesAExibir.Add(5)
                    legendas("NF » Não Frequenta") = 999

                    '------------------------------------------------------------------------------------------------------------
                    '''' EVAL FALTAS -----------------------------------------------------------------------------------------
                    '''' EVAL NOTA FINAL -------------------------------------------------------------------------------------

                Else

                    ' The counters are filled from ddFaltas for this enrolment, discipline and
                    ' option group. With comFaltasTotais the row shows faltasI and
                    ' outrasFaltasMomentoFaltaAcumulada, otherwise faltasI and faltasJ.
                    ImpressoesPautasAvaliacaoHelper.UpdateFaltas_EB031(faltasI, faltasJ, outrasFaltasMomentoFaltaAcumulada, comFaltasTotais, ddFaltas, pk_matricula, Disciplina.PK_Disciplina, Disciplina.FK_GrupoOpcaoDisciplinar)

                    ' Coverage was tested against non-intercalar periods only. Grade, positive
                    ' flag and alinea are read only when the enrolment covers the moment;
                    ' otherwise the defaults stay while absences are still written.
                    If matriculadoEmPeriodoInterrupto Then
                        nfVal.Update_CF_Positiva_NotasInternas(notasInternas, notasEAlineas, pk_matricula, Disciplina.PK_Disciplina, Disciplina.FK_GrupoOpcaoDisciplinar, Disciplina.IDTipo, cf, positiva, alinea, legendas, alineas)
                    End If
                End If

                ' Applied after both branches, so it also hides an NF mark.
                If (motivoNaoAval <> "") Then
                    cf = tranc
                End If

                ' With totals the counts are written as numbers and a zero shows as 0; without
                ' totals a zero count shows as tranc.
                If comFaltasTotais Then
                    listDadosAluno.Add(faltasI)
                    listDadosAluno.Add(outrasFaltasMomentoFaltaAcumulada)
                Else
                    listDadosAluno.Add(If(faltasI = 0, tranc, CStr(faltasI)))
                    listDadosAluno.Add(If(faltasJ = 0, tranc, CStr(faltasJ)))
                End If


                listDadosAluno.Add(cf)
                listDadosAluno.Add(positiva)
                listDadosAluno.Add(alinea)

            Next

            'SITUACOES FINAL DE TURMA
            Dim sitFinal As String = ""
            ' h_situacoesFinais is built from the distinct IDSituacao values of dtMatriculas, so
            ' each row's situation id is a key here.
            Dim situacao_ As SituacaoMatricula = h_situacoesFinais.Item(situacao)

            'eval (3.3.4) Se a situação final for Anulada ou Reativada, o estado final deve ser Matriculado.
            If Not Lists.IsIn(situacao, {1, 4, 6}) AndAlso (uService.EData(dataSituacao) AndAlso dataSituacao <= TermoAtual_DataFim) Then

                ' Situations other than 1, 4 and 6 with a valid date up to the moment's end show
                ' as the abbreviation plus the zero-padded day, month and year.
                sitFinal = situacao_.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded

            ElseIf situacao = 4 Then

                ' In semesters situation 4 is always shown; otherwise it is shown only when dated
                ' before the next period's start.
                Dim stSitFinal = situacao_.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded

                If isSemestre Then
                    sitFinal = stSitFinal
                Else
                    sitFinal = If(dataSituacao < dataInicioPeriodoSeguinte, stSitFinal, "")
                End If

                If (sitFinal <> "") Then

                    ' With the school's RF check on, a student younger than 18 on the situation
                    ' date gets RF instead of the abbreviation, and the RF legend is added.
                    If configEscola.VerificaRF Then

                        ' Age is taken at the situation date, not at the moment's end.
                        Dim idade = (New GLOBAL_.UtilService()).CalculaIdade(dtAluno.Nascimento, dataSituacao)

                        If idade < 18 Then
                            sitFinal = "RF - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                            legendas("RF - Retido por Faltas") = 999
                        End If

                    End If
                End If

            End If

            ' Cutoff for the legend below. For situation 4 it is the situation date itself in
            ' semesters, so any valid date qualifies; otherwise it is the next period's start.
            Dim dataFim = TermoAtual_DataFim

            If situacao = 4 Then
                dataFim = If(isSemestre, dataSituacao, dataInicioPeriodoSeguinte)
            End If

            ' Situations outside the matriculated set that are dated by the cutoff add their
            ' abbreviation and description to the legend, once per id.
            If (Not uService.GetSituacoesMatriculado().Contains(situacao)) Then

                If (uService.EData(dataSituacao) AndAlso dataSituacao <= dataFim) Then

                    If Not lSituacoesAExibir.Contains(situacao) Then
                        lSituacoesAExibir.Add(situacao)
                        legendas(situacao_.Abreviatura & " » " & situacao_.Descricao) = 999
                    End If
                End If

            End If


            ' Only an empty final situation is filled here, and only for semesters or PIEF
            ' enrolments. An alinea id gives its value and adds it to the alinea list; otherwise
            ' the mention listed for the enrolment and class is used.
            If (Trim(sitFinal) = "" AndAlso (isSemestre OrElse mService.CheckAlunoPIEF(pk_matricula))) Then
                If idNaoAvaliacao > 0 Then
                    Dim nAvaliacaoAlinea = New TabelaAvaliacaoAlinea(idNaoAvaliacao)
                    ' The "value » description" text joins the alineas list that SetLegendas
                    ' receives with the table.
                    sitFinal = nAvaliacaoAlinea.Valor
                    alineas.Add(nAvaliacaoAlinea.Valor & " » " & nAvaliacaoAlinea.Descricao)
                Else
                    sitFinal = mService.ListarMencaoByIdMatricula(pk_matricula, pkTurma)
                End If
            End If

            ' The not-subject-to-evaluation text wins over every final situation computed above.
            If (motivoNaoAval <> "") Then
                sitFinal = motivoNaoAval
            End If

            '-------------------------------------------------------------------------------------------------------------------------
            listDadosAluno.Add(sitFinal)
            ' The final situation went into the Averbamentos column. Then come Num_Processo, empty
            ' Alineas and LegendaNotas, and the unformatted name in NomeCompleto.
            listDadosAluno.Add(dtAluno.NumeroProcesso)
            listDadosAluno.Add("")
            listDadosAluno.Add("")
            '' ---------------------------------------------------------
            '' FORMATAR NOME DE ALUNO
            '' ---------------------------------------------------------

            listDadosAluno.Add(dtAluno.Nome)

            ' Throws if the value count exceeds the columns built at the start.
            dtEstrutura.Rows.Add(listDadosAluno.ToArray)

        Next

        ' Marks the added rows unchanged before the table is handed to the helpers below.
        dtEstrutura.AcceptChanges()

        '------------------------------------------------------------------
        '' ORDENAR LEGENDA FALTAS
        Dim sortedDict = (From entry In legendas Order By entry.Value Ascending Select entry.Key).ToList()

        ' Legend texts are ordered by their integer value; entries written in this method use 999,
        ' so they come after any entry with a lower value. The list is passed with the table and
        ' the name of its Averbamentos column.
        dtEstrutura = ebService.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dtEstrutura, "Averbamentos", pkTurma, sortedDict)

        ' Receives the ordered legend texts and the alinea texts collected during the loop.
        ImpressoesPautasAvaliacaoHelper.SetLegendas(dtEstrutura, sortedDict, alineas)

        '' Ordenar por nome completo ou número de ordem na turma
        Dim campoOrdenacao As String = "NomeCompleto"
        ' Alphabetical order uses NomeCompleto, the unformatted name. Otherwise it uses
        ' Num_Processo or Num_Matricula, the first column, which holds the process number itself
        ' when ordemProcesso is set.
        If Not ordenarAlfa Then
            campoOrdenacao = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        End If

        'Limpar coluna de averbamentos
        If Not preencherAverbamentos Then
            ' Averbamentos holds each row's final situation, so without preencherAverbamentos that
            ' text is removed; AcceptChanges keeps the rows unmodified.
            For Each row As DataRow In dtEstrutura.Rows
                row("Averbamentos") = ""
                row.AcceptChanges()
            Next
        End If

        ' Sorting is the last step, so the clearing and the helpers above work on the table in
        ' loop order.
        Return TalroZo.GLOBAL_.UtilService.SortDT(Of Integer)(dtEstrutura, campoOrdenacao, True)


    End Function


    ''' <summary>
    ''' Builds four columns per discipline with fixed FI, FJ and CF names and no alineas. NF needs
    ''' discipline situation 5 and enrolment situation 1; types 1 and 3 go to FI and type 4 to FJ.
    ''' There is no id-0 placeholder or averbamento rewrite. momentoAtivo must not be Nothing.
    ''' </summary>
    Public Shared Function ListarA(pkTurma As Integer, lDisciplinas As List(Of TalroZo.DALDTOs.DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, dadosTrancados As Boolean, formatoNome As FormatoNomeAluno, preencherAverbamentos As Boolean, momentoAtivo As IdentOrmModel.OrganizacaoPeriodo) As DataTable

        ' For three disciplines this gives 2 + 3×4 + 5 = 19 columns.
        Dim dtEstrutura As DataTable = GetDatatableStructure(lDisciplinas, False, False)

        Dim uService As New TalroZo.GLOBAL_.UtilService
        Dim mService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim fService As New EnsinoBasico.FaltasServiceNovoLayout
        Dim ebService As New EnsinoBasico.UtilService
        Dim matriculaerv As New EnsinoBasico.MatriculaService


        Dim alineas As New List(Of String)
        Dim legendas As New Dictionary(Of String, Integer)
        Dim msg_excecao As String = ""
        Dim lSituacoesAExibir As New List(Of Integer)
        Dim response As String = ""

        '-------------------------------------------------
        Dim dtDadosTurma = New DadosExtraTurmaService
        Dim config = dtDadosTurma.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)

        ''---RESGATAR O MOMENTO ATIVO(MOMENTO DE FILTRO)
        momentoAtivo = config.Periodos.FirstOrDefault(Function(x) x.Id = momentoAtivo.Id)

        '---------------------------------------

        If momentoAtivo Is Nothing Then Return dtEstrutura

        Dim TermoAtual_DataInicio As DateTime = momentoAtivo.Inicio
        Dim TermoAtual_DataFim As DateTime = momentoAtivo.Fim

        Dim minData As DateTime = TermoAtual_DataInicio
        Dim totalFaltasCalculadasEntrePeriodos = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(config.IdOrganizacao)

        ' Pent2 não é o ínicio, é o 1º dia de aulas que se tiver.. por isso filtra-se os periodos sequencial
        If (Not totalFaltasCalculadasEntrePeriodos) Then
            ' When the organisation flag is False, the window starts at the earliest
            ' non-intercalar start, as in Listar.
            minData = config.Periodos.FindAll(Function(x) Not x.Intercalar).Min(Function(x) x.Inicio)
        End If

        'Criar dicionário de dados
        Dim matriculasPorAcores As New Dictionary(Of String, String)
        matriculasPorAcores(Matricula.Columns.Pk_Matricula) = "PK_Matricula"

        matriculasPorAcores(Matricula.Columns.Fk_Aluno) = "IDAluno"

        matriculasPorAcores(Matricula.Columns.NumeroOrdemTurma) = "NumeroOrdem" 'NÚMERO DE ORDEM NA TURMA
        matriculasPorAcores(Matricula.Columns.Fk_Nivel) = "IDNivel"
        matriculasPorAcores(Matricula.Columns.Fk_AnoNaTurma) = "IDAnoNaTurma"

        matriculasPorAcores(Matricula.Columns.NaoSujeitoAvaliacao) = "NaoAvaliacao"
        matriculasPorAcores(Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao) = "IDNaoAval"

        matriculasPorAcores(Matricula.Columns.Fk_AlineaAverbamento) = "IDAlineaAverbamento"

        matriculasPorAcores("ISNULL(" + Matricula.Columns.AlunoPIEF + ", 0)") = "PIEF"
        matriculasPorAcores(Matricula.Columns.DataConclusaoPIEF) = "DataConclusaoPIEF"

        '---------------------------------------------------------------------------------------------------------

        'Obter Alunos e Matrículas Válidos
        Dim dtMatriculas As DataTable
        'Nota: Montagem da SQL Statement
        '' - Contornar problema de existirem registos de Matrícula com a mesma Data de Situação de Matrícula
        'Variáveis de binding já têm proteção contra SQL Injection.
        dtMatriculas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
            DB.Select("MIN(" + Matricula.Columns.Fk_SituacaoDaMatricula + ") IDSituacao", "MAX(" + Matricula.Columns.DataSituacaoDaMatricula + ") DataSituacao", String.Join(", ", matriculasPorAcores.Select(Function(x) x.Key + " " + x.Value))).From(Matricula.Schema).BuildSqlStatement() +
            " WHERE " + Matricula.Columns.Fk_Turma + " = @pkTurma AND " + uService.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo") +
            " GROUP BY " + String.Join(", ", matriculasPorAcores.Keys), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataTermo", TermoAtual_DataFim))

        Dim lMatriculas = DataTables.Distinct(dtMatriculas, "PK_Matricula")

        Dim lOCurriculares = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList

        Dim lOfertas = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList

        Dim hAlunos = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(dtMatriculas, "IDAluno"))

        'VAMOS BUSCAR AS SITUACOES A DISCIPLINAS
        Dim dicMulti = mService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertas, 1)

        'TODAS AS FALTAS 
        Dim ddFaltas As DataTable = fService.DaListaNumeroFaltasPorPeriodo(lMatriculas, minData, TermoAtual_DataFim, lOCurriculares, momentoAtivo.PeriodoClassico, False, False)

        'Nota Final
        Dim nfVal As ImpressoesPautasAvaliacaoHelper = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas, lMatriculas, momentoAtivo.Id, anoLectivo, Nothing)

        'SITUAÇÃO FINAL DA TURMA
        Dim h_situacoesFinais = EnsinoBasico.UtilService.HashSituacao(DataTables.Distinct(dtMatriculas, "IDSituacao"))

        'Se estiver para esconder dados trancados, substituir o valor do grau pelo estado 
        Dim tranc = If(dadosTrancados, "--", "")

        Dim hashNomeAluno = GLOBAL_.AlunoService.GetNomeAlunoFormatado(hAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
        ''' Ciclo das Matrículas
        For Each row As DataRow In dtMatriculas.Rows

            ' PIEF visibility is checked against the moment's start here.
            If (Not matriculaerv.VerificaSeAlunoPIEFDeveAparecerNaPauta(row.Try(Of Boolean)("PIEF", False), row.Try(Of Date)("DataConclusaoPIEF", New DateTime(1900, 1, 1)), momentoAtivo.Inicio)) Then
                Continue For
            End If

            Dim dataSituacao = row.Try(Of Date)("DataSituacao", New DateTime(1900, 1, 1))
            Dim situacao = row.Try("IDSituacao", 0)

            ' The situation's date part is compared with the moment's full end value, so when that
            ' end carries a time of day, a situation dated on the end day itself is also dropped.
            If situacao = 11 AndAlso dataSituacao.Date < momentoAtivo.Fim Then
                Continue For
                'VAMOS SEGUIF A PROXIMA MATRICULA
            End If


            Dim pk_matricula As Integer = row.Item("PK_Matricula")
            Dim idNaoAvaliacao As Integer = 0
            If Not (row.Item("IDAlineaAverbamento") Is DBNull.Value) Then idNaoAvaliacao = row.Item("IDAlineaAverbamento")
            'Verificar se o aluno está matriculado compreendido em Período Interrúpto (True) - Nome, Número e estado "Interrupto"
            Dim matriculadoEmPeriodoInterrupto As Boolean = MomentosAvaliacaoHelper.IsMomentoAbrangidoPelaDataMatricula(pk_matricula, config.Periodos, momentoAtivo)

            'DADOS IDENTIFICAÇÃO DO ALUNO
            Dim dtAluno = hAlunos.Item(row.Item("IDAluno"))
            ' Each row here carries 2 + 4 per discipline + 5 values, matching the layout without
            ' alinea columns.
            Dim listDadosAluno = New List(Of String)
            Dim nrOrdem As String = row.Try(Of String)("NumeroOrdem", "0")
            If ordemProcesso Then
                nrOrdem = dtAluno.NumeroProcesso
            End If
            listDadosAluno.Add(If(nrOrdem = "0", tranc, nrOrdem))
            listDadosAluno.Add(hashNomeAluno.Item(dtAluno.Pk_IdentAluno))

            Dim motivoNaoAval As String = ""
            ' A missing value reads False; the motive text later blanks every grade cell and
            ' replaces the final situation.
            If row.Try(Of Boolean)("NaoAvaliacao", False) Then
                Dim nAval = New MotivoNaoSujeitoAvaliacao(row.Try("IDNaoAval", 0))
                motivoNaoAval = nAval.Motivo
            End If

            '' DADOS POR DISCIPLINA
            For Each Disciplina In lDisciplinas

                '-------------------------------------------------------------------------------------------------------------------------
                '''' ITERAR POR DISCIPLINA
                Dim d = Disciplina
                Dim cf As String = tranc
                Dim faltas As Integer = 0
                Dim outrasFaltas As Integer = 0
                Dim idSituacao As Integer = 0
                Dim positiva As Integer = -1

                ' Same "matricula#oferta" key form that dicMulti uses; 0 remains when the key is
                ' absent.
                Dim key As String = pk_matricula & "#" & d.FK_OfertaCurricular

                'GET SITUACAO MATRICULA NESTA DISCIPLINA ACTUAL
                If (dicMulti.ContainsKey(key)) Then
                    idSituacao = CInt(dicMulti(key)(0))
                End If

                ' NF is written whenever the discipline situation is 5 and the enrolment situation
                ' is 1, independent of moment coverage; articulated teaching plays no part here.
                If idSituacao = 5 AndAlso situacao = 1 Then

                    cf = "NF"
                    lSituacoesAExibir.Add(5)
                    legendas("NF » Não Frequenta") = 999

                    '------------------------------------------------------------------------------------------------------------
                    '''' EVAL FALTAS -----------------------------------------------------------------------------------------
                    '''' EVAL NOTA FINAL -------------------------------------------------------------------------------------
                Else

                    ' FILTRAR AS FALTAS pelo Critério da Disciplina
                    Dim filter As String = "Fk_Matricula = " & pk_matricula & " AND Fk_Disciplina = " & d.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & d.FK_GrupoOpcaoDisciplinar

                    'agrupar as faltas por matricula
                    Dim aResults = ddFaltas.Select(filter)
                    ' Example: matching rows of types 1, 3 and 4 with 2, 1 and 5 absences give
                    ' outrasFaltas 3 and faltas 5; other types are ignored.
                    For Each r As DataRow In aResults
                        Dim numAulas As Integer = r.Try("Faltas", 0)
                        Select Case r.Try("Fk_TipoFalta", 0)
                            Case 1
                                outrasFaltas += numAulas
                            Case 3
                                outrasFaltas += numAulas
                            Case 4
                                faltas += numAulas
                        End Select
                    Next

                    ' Grades are read only when the enrolment covers the moment, here tested
                    ' against all configured periods including intercalar ones.
                    If (matriculadoEmPeriodoInterrupto) Then
                        nfVal.Update_CF_Positiva(pk_matricula, d.PK_Disciplina, d.FK_GrupoOpcaoDisciplinar, d.IDTipo, cf, positiva, legendas, alineas)
                    End If

                End If

                If (motivoNaoAval <> "") Then
                    cf = tranc
                End If

                ' outrasFaltas fills the FI column and faltas the FJ column; a zero shows as
                ' tranc.
                listDadosAluno.Add(If(outrasFaltas = 0, tranc, CStr(outrasFaltas)))
                listDadosAluno.Add(If(faltas = 0, tranc, CStr(faltas)))
                listDadosAluno.Add(cf)
                ' -1 stays as Positiva when no grade was read.
                listDadosAluno.Add(positiva)

            Next

            'SITUACOES FINAL DE TURMA
            Dim sitFinal As String = ""

            Dim situacao_ As SituacaoMatricula = h_situacoesFinais.Item(situacao)
            ' Situations other than 1, 4 and 6 with a valid date up to the moment's end show as
            ' abbreviation and date.
            If (Not Lists.IsIn(situacao, {1, 4, 6})) AndAlso (uService.EData(dataSituacao) AndAlso dataSituacao <= TermoAtual_DataFim) Then
                sitFinal = situacao_.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded

            ElseIf (situacao = 4) Then
                ' Situation 4 is shown only when dated strictly before the moment's end, with no
                ' semester or next-period distinction.
                Dim stSitFinal = situacao_.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                sitFinal = If(dataSituacao < TermoAtual_DataFim, stSitFinal, "")
            End If


            'eval (3.3.4) Se a situação final for Anulada ou Reativada, o estado final deve ser Matriculado.
            Dim dataFim = TermoAtual_DataFim
            ' The legend cutoff is always the moment's end here.
            If Not uService.GetSituacoesMatriculado().Contains(situacao) AndAlso uService.EData(dataSituacao) AndAlso (dataSituacao <= dataFim) Then

                If Not lSituacoesAExibir.Contains(situacao) Then
                    lSituacoesAExibir.Add(situacao)
                    legendas(situacao_.Abreviatura & " » " & situacao_.Descricao) = 999
                End If

            End If

            '-------------------------------------------------------------------------------------------------------------------------

            'Adicionada condição para verificar Não Sujeito a Avaliação
            If (motivoNaoAval <> "") Then
                ' The not-subject-to-evaluation text replaces any final situation.
                sitFinal = motivoNaoAval
            End If

            '-------------------------------------------------------------------------------------------------------------------------
            listDadosAluno.Add(sitFinal)
            ' Trailing cells in column order: Num_Processo, empty Alineas and LegendaNotas, then
            ' the name in NomeCompleto.
            listDadosAluno.Add(dtAluno.NumeroProcesso)
            listDadosAluno.Add("")
            listDadosAluno.Add("")
            '' ---------------------------------------------------------
            '' FORMATAR NOME DE ALUNO
            '' ---------------------------------------------------------
            listDadosAluno.Add(dtAluno.Nome)


            dtEstrutura.Rows.Add(listDadosAluno.ToArray)

        Next


        dtEstrutura.AcceptChanges()
        '------------------------------------------------------------------
        '' ORDENAR LEGENDA FALTAS
        Dim sortedDict = (From entry In legendas Order By entry.Value Ascending Select entry.Key).ToList()

        ' No averbamento rewrite runs here; legends and alineas go straight to SetLegendas.
        ImpressoesPautasAvaliacaoHelper.SetLegendas(dtEstrutura, sortedDict, alineas)

        '' Ordenar por nome completo ou número de ordem na turma
        Dim campoOrdenacao As String = "NomeCompleto"
        If Not ordenarAlfa Then
            ' Num_Matricula holds the process number itself when ordemProcesso is set.
            campoOrdenacao = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        End If

        'Limpar coluna de averbamentos
        If Not preencherAverbamentos Then
            For Each row As DataRow In dtEstrutura.Rows
                ' Averbamentos holds the final situation, which is removed when
                ' preencherAverbamentos is off.
                row("Averbamentos") = ""
                row.AcceptChanges()
            Next
        End If
        Return TalroZo.GLOBAL_.UtilService.SortDT(Of Integer)(dtEstrutura, campoOrdenacao, True)
    End Function

    ''' <summary>
    ''' Like ListarA, but the second column of each discipline is FT and the grade column NV: FI
    ''' shows types 1 and 3, FT types 1, 3 and 4 together. The enrolment query groups through
    ''' aggregates and filters with HAVING, PIEF is checked against the moment's end, and the
    ''' averbamento rewrite runs before the legends.
    ''' </summary>
    Public Shared Function ListarA_ComFaltasTotais(pkTurma As Integer, lDisciplinas As IEnumerable(Of TalroZo.DALDTOs.DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, dadosTrancados As Boolean, formatoNome As FormatoNomeAluno, preencherAverbamentos As Boolean, momentoAtivo As IdentOrmModel.OrganizacaoPeriodo) As DataTable

        ' FT and NV columns without alineas; two disciplines give 2 + 2×4 + 5 = 15 columns.
        Dim dtEstrutura As DataTable = GetDatatableStructure(lDisciplinas, True, False, "NV")

        Dim uService As New TalroZo.GLOBAL_.UtilService
        Dim mService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim fService As New EnsinoBasico.FaltasServiceNovoLayout
        Dim ebService As New EnsinoBasico.UtilService
        Dim matriculaerv As New EnsinoBasico.MatriculaService


        Dim alineas As New List(Of String)
        Dim legendas As New Dictionary(Of String, Integer)
        Dim msg_excecao As String = ""
        Dim lSituacoesAExibir As New List(Of Integer)
        Dim response As String = ""

        '-------------------------------------------------
        Dim dtDadosTurma = New DadosExtraTurmaService
        Dim config = dtDadosTurma.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)

        ''---RESGATAR O MOMENTO ATIVO(MOMENTO DE FILTRO)
        momentoAtivo = config.Periodos.FirstOrDefault(Function(x) x.Id = momentoAtivo.Id)

        '---------------------------------------

        If momentoAtivo Is Nothing Then Return dtEstrutura

        Dim TermoAtual_DataInicio As DateTime = momentoAtivo.Inicio
        Dim TermoAtual_DataFim As DateTime = momentoAtivo.Fim

        ' Ordering by end first makes this the later-starting period that ends earliest,
        ' independent of list order.
        Dim ultimoPeriodo As IdentOrmModel.OrganizacaoPeriodo = config.Periodos.OrderBy(Function(x) x.Fim).FirstOrDefault(Function(x) x.Inicio > momentoAtivo.Inicio)

        ' Falls back to the active moment's end when no period starts later.
        Dim TermoAtual_DataFim_CalculoFaltas As DateTime = If(ultimoPeriodo IsNot Nothing, ultimoPeriodo.Inicio, momentoAtivo.Fim)


        Dim pent2 As DateTime = TermoAtual_DataInicio


        Dim totalFaltasCalculadasEntrePeriodos = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(config.IdOrganizacao)

        ' Pent2 não é o ínicio, é o 1º dia de aulas que se tiver.. por isso filtra-se os periodos sequencial
        'Mas se o periodo contar as faltas dadas ,temos de "desfazer a regra"

        If (Not totalFaltasCalculadasEntrePeriodos) Then
            ' When the organisation flag is False, the window starts at the earliest
            ' non-intercalar start.
            pent2 = config.Periodos.FindAll(Function(x) Not x.Intercalar).Min(Function(x) x.Inicio)
        End If

        '---------------------------------------------------------------------------------------------------------


        'Obter Alunos e Matrículas Válidos
        Dim dtMatriculas As DataTable
        'Nota: Montagem da SQL Statement
        'não é necessário pois utilizam-se os valores únicos da tabela. SO estiver a dar erro, é só remover a respetiva coluna do agrupamento
        Dim grupos As SubSonic.Aggregate() = {Matricula.Pk_MatriculaColumn.Group("PK_Matricula"), Matricula.Fk_AlunoColumn.Group("IDAluno"), Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdem"), Matricula.Fk_SituacaoDaMatriculaColumn.Min("IDSituacao"), Matricula.DataSituacaoDaMatriculaColumn.Max("DataSituacao"), Matricula.Fk_TurmaColumn.Group(""), Matricula.Fk_NivelColumn.Group("IDNivel"), Matricula.Fk_AnoNaTurmaColumn.Group("IDAnoNaTurma"), Matricula.NaoSujeitoAvaliacaoColumn.Group("NaoAvaliacao"), Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn.Group("IDNaoAval"), Matricula.Fk_AlineaAverbamentoColumn.Group("IDAlineaAverbamento"), Matricula.DataMatriculaColumn.Group(""), Matricula.AlunoPIEFColumn.Group("PIEF"), Matricula.DataConclusaoPIEFColumn.Group("DataConclusaoPIEF")}

        'Variáveis de binding já têm proteção contra SQL Injection.
        dtMatriculas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, DB.Select(grupos).From(Matricula.Schema).BuildSqlStatement() + " HAVING " + Matricula.Columns.Fk_Turma + " = @pkTurma AND " + uService.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo"), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataTermo", TermoAtual_DataFim))
        ' Every column except the situation and its date is grouped, and those two take MIN and
        ' MAX. Fk_Turma and DataMatricula are grouped so the HAVING clause can filter on them with
        ' the bound parameters.
        Dim lMatriculas = DataTables.Distinct(dtMatriculas, "PK_Matricula")

        ' These Select calls are deferred, so each consumer enumerates lDisciplinas again.
        Dim lOCurriculares = lDisciplinas.Select(Function(x) x.PK_Disciplina)

        Dim lOfertas = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular)

        Dim hAlunos = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(dtMatriculas, "IDAluno"))

        'VAMOS BUSCAR AS SITUACOES A DISCIPLINAS
        Dim dicMulti = mService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertas, 1)

        'TODAS AS FALTAS 
        Dim ddFaltas As DataTable = fService.DaListaNumeroFaltasPorPeriodo(lMatriculas, pent2, TermoAtual_DataFim, lOCurriculares, momentoAtivo.PeriodoClassico, False, False)

        'Nota Final 
        Dim nfVal As ImpressoesPautasAvaliacaoHelper = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas.ToList, lMatriculas, momentoAtivo.Id, anoLectivo, Nothing)

        'SITUAÇÃO FINAL DA TURMA
        Dim h_situacoesFinais = EnsinoBasico.UtilService.HashSituacao(DataTables.Distinct(dtMatriculas, "IDSituacao"))

        'Se estiver para esconder dados trancados, substituir o valor do grau pelo estado 
        Dim tranc = If(dadosTrancados, "--", "")

        Dim hashNomeAluno = GLOBAL_.AlunoService.GetNomeAlunoFormatado(hAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

        ''' Ciclo das Matrículas
        For Each row As DataRow In dtMatriculas.Rows

            ' Unlike the other two functions, PIEF visibility is checked against the moment's end.
            If (Not matriculaerv.VerificaSeAlunoPIEFDeveAparecerNaPauta(row.Try(Of Boolean)("PIEF", False), row.Try(Of Date)("DataConclusaoPIEF", New DateTime(1900, 1, 1)), momentoAtivo.Fim)) Then

                Continue For
            End If

            Dim dataSituacao = row.Try(Of Date)("DataSituacao", New DateTime(1900, 1, 1))
            Dim situacao = row.Try("IDSituacao", 0)

            ' Situation 11 dated before the moment's end value is skipped.
            If situacao = 11 AndAlso dataSituacao.Date < TermoAtual_DataFim Then
                Continue For
            End If

            Dim pk_matricula As Integer = row.Item("PK_Matricula")
            Dim idNaoAvaliacao As Integer = row.Try("IDAlineaAverbamento", 0)
            'Verificar se o aluno está matriculado compreendido em Período Interrúpto (True) - Nome, Número e estado "Interrupto"
            Dim matriculadoEmPeriodoInterrupto As Boolean = MomentosAvaliacaoHelper.IsMomentoAbrangidoPelaDataMatricula(pk_matricula, config.Periodos, momentoAtivo)

            'DADOS IDENTIFICAÇÃO DO ALUNO
            Dim dtAluno = hAlunos.Item(row.Item("IDAluno"))
            ' Each row carries 2 + 4 per discipline + 5 values, matching the FT/NV layout.
            Dim listDadosAluno = New List(Of String)
            Dim nrOrdem As String = row.Try(Of String)("NumeroOrdem", "0")
            If ordemProcesso Then
                nrOrdem = dtAluno.NumeroProcesso
            End If
            listDadosAluno.Add(If(nrOrdem = "0", tranc, nrOrdem))
            listDadosAluno.Add(hashNomeAluno.Item(dtAluno.Pk_IdentAluno))

            Dim motivoNaoAval As String = ""
            If uService.TryGetValue(Of Boolean)(row.Item("NaoAvaliacao"), False) Then
                Dim nAval = New MotivoNaoSujeitoAvaliacao(row.Try("IDNaoAval", 0))
                motivoNaoAval = nAval.Motivo

            End If

            '' DADOS POR DISCIPLINA
            For Each Disciplina In lDisciplinas

                '-------------------------------------------------------------------------------------------------------------------------
                '''' ITERAR POR DISCIPLINA
                Dim d = Disciplina
                Dim cf As String = tranc
                Dim outrasFaltasMomentoFaltaAcumulada As Integer = 0
                Dim outrasFaltas As Integer = 0
                Dim idSituacao As Integer = 0
                Dim positiva As Integer = -1

                Dim key As String = pk_matricula & "#" & d.FK_OfertaCurricular

                'GET SITUACAO MATRICULA NESTA DISCIPLINA ACTUAL
                If (dicMulti.ContainsKey(key)) Then
                    idSituacao = CInt(dicMulti(key)(0))
                End If

                ' NF needs discipline situation 5 and enrolment situation 1, independent of moment
                ' coverage.
                If idSituacao = 5 AndAlso situacao = 1 Then
                    cf = "NF"

                    lSituacoesAExibir.Add(5)
                    legendas("NF » Não Frequenta") = 999

                    '------------------------------------------------------------------------------------------------------------
                    '''' EVAL FALTAS -----------------------------------------------------------------------------------------
                    '''' EVAL NOTA FINAL -------------------------------------------------------------------------------------

                Else

                    ' FILTRAR AS FALTAS pelo Critério da Disciplina
                    Dim filter As String = "Fk_Matricula = " & pk_matricula & " AND Fk_Disciplina = " & d.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & d.FK_GrupoOpcaoDisciplinar

                    'agrupar as faltas por matricula
                    Dim aResults = ddFaltas.Select(filter)
                    ' Example: matching rows of types 1, 3 and 4 with 2, 1 and 5 absences give
                    ' outrasFaltas 3 and outrasFaltasMomentoFaltaAcumulada 8.
                    For Each r As DataRow In aResults
                        Dim numAulas As Integer = r.Try("Faltas", 0)
                        Select Case r.Try("Fk_TipoFalta", 0)
                            Case 1
                                outrasFaltas += numAulas
                                outrasFaltasMomentoFaltaAcumulada += numAulas
                            Case 3
                                outrasFaltas += numAulas
                                outrasFaltasMomentoFaltaAcumulada += numAulas

                            Case 4
                                outrasFaltasMomentoFaltaAcumulada += numAulas

                        End Select
                    Next

                    ' Grades are read only when the enrolment covers the moment, tested against
                    ' all configured periods.
                    If (matriculadoEmPeriodoInterrupto) Then
                        nfVal.Update_CF_Positiva(pk_matricula, d.PK_Disciplina, d.FK_GrupoOpcaoDisciplinar, d.IDTipo, cf, positiva, legendas, alineas)
                    End If

                End If

                If (motivoNaoAval <> "") Then
                    cf = tranc
                End If

                ' FI then FT; a zero shows as tranc, unlike the raw totals written by Listar.
                listDadosAluno.Add(If(outrasFaltas = 0, tranc, CStr(outrasFaltas)))
                listDadosAluno.Add(If(outrasFaltasMomentoFaltaAcumulada = 0, tranc, CStr(outrasFaltasMomentoFaltaAcumulada)))
                listDadosAluno.Add(cf)
                listDadosAluno.Add(positiva)

            Next

            'SITUACOES FINAL DE TURMA
            Dim sitFinal As String = ""
            Dim situacao_ As SituacaoMatricula = h_situacoesFinais.Item(situacao)
            If (Not (Lists.IsIn(situacao, {1, 4, 6})) AndAlso (uService.EData(dataSituacao) AndAlso dataSituacao <= TermoAtual_DataFim)) Then
                sitFinal = situacao_.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded

            ElseIf (situacao = 4) Then
                Dim stSitFinal = situacao_.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                ' Situation 4 is shown only when dated strictly before the moment's end.
                sitFinal = If(dataSituacao < TermoAtual_DataFim, stSitFinal, "")
            End If


            'eval (3.3.4) Se a situação final for Anulada ou Reativada, o estado final deve ser Matriculado.
            Dim dataFim = TermoAtual_DataFim
            ' The legend cutoff is always the moment's end here.
            If Not uService.GetSituacoesMatriculado().Contains(situacao) AndAlso uService.EData(dataSituacao) AndAlso (dataSituacao <= dataFim) Then

                If Not lSituacoesAExibir.Contains(situacao) Then
                    lSituacoesAExibir.Add(situacao)
                    legendas(situacao_.Abreviatura & " » " & situacao_.Descricao) = 999
                End If

            End If


            '-------------------------------------------------------------------------------------------------------------------------

            'Adicionada condição para verificar Não Sujeito a Avaliação
            If (motivoNaoAval <> "") Then
                sitFinal = motivoNaoAval
            End If

            '-------------------------------------------------------------------------------------------------------------------------
            listDadosAluno.Add(sitFinal)
            listDadosAluno.Add(dtAluno.NumeroProcesso)
            listDadosAluno.Add("")
            listDadosAluno.Add("")
            '' ---------------------------------------------------------
            '' FORMATAR NOME DE ALUNO
            '' ---------------------------------------------------------
            listDadosAluno.Add(dtAluno.Nome)

            dtEstrutura.Rows.Add(listDadosAluno.ToArray)
        Next


        dtEstrutura.AcceptChanges()
        '------------------------------------------------------------------
        '' ORDENAR LEGENDA FALTAS
        Dim sortedDict = (From entry In legendas Order By entry.Value Ascending Select entry.Key).ToList()

        ' The Averbamentos column, holding each final situation, is rewritten before legends are
        ' set, as in Listar.
        dtEstrutura = ebService.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dtEstrutura, "Averbamentos", pkTurma, sortedDict)

        ImpressoesPautasAvaliacaoHelper.SetLegendas(dtEstrutura, sortedDict, alineas)

        '' Ordenar por nome completo ou número de ordem na turma
        Dim campoOrdenacao As String = "NomeCompleto"
        If Not ordenarAlfa Then
            campoOrdenacao = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        End If

        'Limpar coluna de averbamentos
        If Not preencherAverbamentos Then
            For Each row As DataRow In dtEstrutura.Rows
                row("Averbamentos") = ""
                row.AcceptChanges()
            Next
        End If
        Return TalroZo.GLOBAL_.UtilService.SortDT(Of Integer)(dtEstrutura, campoOrdenacao, True)
    End Function

    ''' <summary>
    ''' Builds the empty layout that callers fill by position: Num_Matricula and Nome, then one
    ''' block per discipline numbered from 1, then Averbamentos, Num_Processo, Alineas, LegendaNotas
    ''' and NomeCompleto.
    ''' </summary>
    Private Shared Function GetDatatableStructure(lDisciplinas As IEnumerable(Of TalroZo.DALDTOs.DTODisciplinasTurma), comFaltasTotais As Boolean, comAlinea As Boolean, Optional nomeColunaCF As String = "CF") As DataTable
        Dim dtEstrutura As New DataTable
        dtEstrutura.Columns.Add("Num_Matricula", GetType(String))
        dtEstrutura.Columns.Add("Nome", GetType(String))

        ' Count enumerates the sequence; an empty one leaves only the seven fixed columns.
        Dim nrDisciplinas As Integer = lDisciplinas.Count
        ' Example with comFaltasTotais True, comAlinea False and nomeColunaCF "NV": discipline 1
        ' adds FI1, FT1, NV1 and Positiva1.
        For i = 1 To nrDisciplinas
            dtEstrutura.Columns.Add("FI" & i, GetType(String))
            dtEstrutura.Columns.Add(If(comFaltasTotais, "FT", "FJ") & i, GetType(String))
            dtEstrutura.Columns.Add(nomeColunaCF & i, GetType(String))
            ' Positiva is the only Integer column; all others hold text.
            dtEstrutura.Columns.Add("Positiva" & i, GetType(Integer))
            If comAlinea Then
                dtEstrutura.Columns.Add("AL" & i, GetType(String))
            End If

        Next

        dtEstrutura.Columns.Add("Averbamentos", GetType(String))
        dtEstrutura.Columns.Add("Num_Processo", GetType(String))
        dtEstrutura.Columns.Add("Alineas", GetType(String))
        dtEstrutura.Columns.Add("LegendaNotas", GetType(String))

        ' NomeCompleto comes last and is the sort key when alphabetical order is requested.
        dtEstrutura.Columns.Add("NomeCompleto", GetType(String))

        Return dtEstrutura
    End Function
End Class
End Namespace
