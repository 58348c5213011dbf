' Builds a per-student results sheet for one class and period as a DataTable: one row per
' enrolment, with six columns per discipline for justified and unjustified absences, grade, CIF,
' evaluation code and alinea, followed by the enrolment situation, process number and two legends.
' A grouped SQL query first loads the class enrolments. Absences, grades, line situations, student
' identities and evaluation records are then bulk-loaded once and filtered in memory for each
' student and discipline. A few per-student and per-discipline lookups still hit the database
' inside the loops. The legends of non-numeric grades and alineas build up across all students and
' are copied into every row at the end, just before the sort.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic

Namespace EnsinoSecundario
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Column order is fixed by lDisciplinas. With two disciplines the table has Num_Matricula,
        ''' Nome, FJ1..AL1, FJ2..AL2, Averbamentos, Num_Processo, Alineas and LegendaNotas, which is
        ''' 18 columns, or 19 with PAT. Each row is filled positionally from lInfo, so the Add calls
        ''' below must stay in this order.
        ''' </summary>
        Public Function ImprimirMapa003FComAlineas(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal maxDataSituacaoEF As Date, ByVal lDisciplinas As List(Of DALDTOs.DTODisciplinasTurma), ByVal ordemProcesso As Boolean, ByVal anoLectivo As Integer, ByVal ordenarAlfa As Boolean, ByVal soMatriculados As Boolean, ByVal comAverb As Boolean, ByVal semAverb As Boolean, ByVal semAverbPositivos As Boolean, ByVal semAverNegativos As Boolean, ByVal eTecnologico As Boolean, ByVal comCifPositivosNasReprov As Boolean, ByVal formatoNome As FormatoNomeAluno, mostraFaltasSeExcuidoPorFaltas As Boolean, mostraCIFNegativo As Boolean) As DataTable
            Dim utils As New GLOBAL_.UtilService
            Dim matsService As New EnsinoBasico.MatriculasNovoLayoutService
            Dim ms As New MatriculasService
            Dim fs As New FaltasService
            Dim identService As New EnsinoBasico.UtilService

            ' Holds alinea IDs already written to alineasAcc, so each alinea text appears once in
            ' the legend however many grades use it.
            Dim alunosTransferidosProc As New List(Of Integer)
            Dim alineasAcc As String = ""
            ' Non-numeric grade values already written to allNotas, checked before appending so
            ' the grade legend has no repeats.
            Dim lAlineas As New List(Of String)
            Dim allNotas As String = ""


            Dim dt As New DataTable
            dt.Columns.Add("Num_Matricula", GetType(String))
            dt.Columns.Add("Nome", GetType(String))

            Dim numDisciplinas As Integer = lDisciplinas.Count
            For i As Integer = 1 To numDisciplinas
                dt.Columns.Add("FJ" & i, GetType(String))
                dt.Columns.Add("FI" & i, GetType(String))
                dt.Columns.Add("CF" & i, GetType(String))
                dt.Columns.Add("CIF" & i, GetType(String))
                dt.Columns.Add("AV" & i, GetType(String))
                dt.Columns.Add("AL" & i, GetType(String))
            Next

            dt.Columns.Add("Averbamentos", GetType(String))

            dt.Columns.Add("Num_Processo", GetType(Integer))
            dt.Columns.Add("Alineas", GetType(String))
            dt.Columns.Add("LegendaNotas", GetType(String))

            If eTecnologico Then dt.Columns.Add("PAT", GetType(Integer))

            dt.AcceptChanges()

            'matricula, aluno,nome, situacao
            Dim query As String = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                    New Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.Min),
                    New Aggregate(DALENSINOBASICO.LinhaMatricula.TransitaAnoColumn, "Transita", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy)
                ).From(DALENSINOBASICO.Matricula.Schema).
                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                    InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                   BuildSqlStatement()
            ' The statement is built with GroupBy aggregates, so the class filter is appended as a
            ' HAVING clause after BuildSqlStatement. Line situation 9 is always excluded here.
            query += " HAVING " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
            query += " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"

            If soMatriculados Then
                ' With soMatriculados set, only line situations 1 and 8 remain.
                query += " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"
            End If

            ' The class id is passed as the @pkTurma parameter rather than concatenated into the
            ' SQL.
            Dim dtMats As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, Parameter("pkTurma", pkTurma))

            'vai carregar todas as matriculas da turma e identificar quais lá foram excluídas por faltas
            Dim lMatsID As List(Of Integer) = dtMats.Distinct(Of Integer)("PK_Matricula").ToList

            Dim lDisciplinasID As List(Of Integer) = (From dtr As DALDTOs.DTODisciplinasTurma In lDisciplinas Select dtr.PK_Disciplina).ToList
            Dim lOfertasCurriculares As List(Of Integer) = (From dtr As DALDTOs.DTODisciplinasTurma In lDisciplinas Select dtr.FK_OfertaCurricular).ToList
            Dim dIdentsAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dtMats.Distinct(Of Integer)("IDAluno"))
            ' Keys have the form "matricula#oferta", for example "120#45". Element 0 of each list
            ' is read as the situation id and element 1 as its date.
            Dim dMatsSitsDisc As Dictionary(Of String, List(Of String)) = matsService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatsID, lOfertasCurriculares, 1)

            Dim dtFaltas As DataTable = fs.DaListaNumeroFaltasPorPeriodoSecundario(lMatsID, dataInicio, dataTermo, lDisciplinas, periodo, pkTurma, False)

            Dim dtNotas As DataTable = ms.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(lDisciplinasID, lMatsID, periodo, pkTurma)

            Dim dHashSitMat As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dtMats.Distinct(Of Integer)("IDSituacao"))
            ' School configuration is read for Fk_Escola 1. Its VerificaRF flag drives the RF
            ' situation text further down.
            Dim confEscola As New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)


            ' Turma-level evaluation records for all listed enrolments are loaded in one query,
            ' and each student's record is picked from this list in memory.
            Dim lAVM As List(Of DALENSINOBASICO.AvaliacaoMatriculaTurma) = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).
                                                                                            Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(lMatsID).
                                                                                            And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteAsCollection(Of DALENSINOBASICO.AvaliacaoMatriculaTurmaCollection)().GetList()

            ' The full AvaliacaoMatricula table is loaded. It maps the pkSit found per student to
            ' the text shown in the Averbamentos column.
            Dim lAV As List(Of DALENSINOBASICO.AvaliacaoMatricula) = New DALENSINOBASICO.AvaliacaoMatriculaCollection().Load().GetList()

            Dim maFaltas As New List(Of Integer)

            ' Formatted names are keyed by IdentAluno id and looked up in the loop with
            ' identAluno.Pk_IdentAluno.
            Dim dIdentAlunosFormatados As Dictionary(Of Integer, String) = GLOBAL_.AlunoService.GetNomeAlunoFormatado(dIdentsAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

            For Each dr As DataRow In dtMats.Rows
                Dim pkMatricula As Integer = dr("PK_Matricula")
                ' maFaltas records enrolments already output. Only the first row of an enrolment
                ' that the grouped query returned several times is used, which avoids duplicate
                ' student rows.
                If maFaltas.Contains(pkMatricula) Then Continue For
                maFaltas.Add(pkMatricula)

                Dim idAluno As Integer = dr("IDAluno")

                ' This is a dictionary indexer, so it throws KeyNotFoundException if no identity
                ' was loaded for the student.
                Dim identAluno As DALIDENT.IdentAluno = dIdentsAlunos(idAluno)
                Dim lInfo As New List(Of String)

                'Num_Matricula
                Dim num As String = utils.TryGetValue(dr("NumeroOrdem"), "0")
                Dim turmaID As Integer = utils.TryGetValue(dr("TurmaNaMatricula"), 0)
                ' TurmaNaMatricula is the MIN class over the enrolment's lines, so it can differ
                ' from pkTurma. In that case the number comes from MatriculaSecundarioExtra for
                ' this class, or is "0" when none exists.
                If pkTurma <> turmaID Then 'matricula exclusiva para efeitos de exame
                    Dim matriculaExtra As DALENSINOBASICO.MatriculaSecundarioExtra = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema).
                        Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                        And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of DALENSINOBASICO.MatriculaSecundarioExtra)()

                    num = "0"
                    If matriculaExtra IsNot Nothing Then num = matriculaExtra.Numeracao.ToString

                End If

                ' ordemProcesso overrides any number found above with the student's process
                ' number.
                If ordemProcesso Then
                    num = identAluno.NumeroProcesso.ToString
                End If
                lInfo.Add(num)

                'nome aluno
                lInfo.Add(dIdentAlunosFormatados(identAluno.Pk_IdentAluno))

                Dim motivoNASujeitoAvaliacao As String = ""
                ' When the enrolment is flagged as not subject to evaluation, the motive text is
                ' kept. It later blanks every discipline's grade to "--" and replaces the
                ' situation column.
                If utils.TryGetValue(dr("NaoAvaliacao"), False) Then
                    Dim motivo As New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(utils.TryGetValue(dr("IDNaoAval"), 0))
                    motivoNASujeitoAvaliacao = motivo.Motivo

                End If

                Dim pkSit As Integer = 0
                ' Find returns the first turma evaluation for this enrolment. pkSit stays 0 when
                ' none exists, which then matches neither the SP rule nor an AvaliacaoMatricula
                ' lookup.
                Dim avm As DALENSINOBASICO.AvaliacaoMatriculaTurma = lAVM.Find(New Predicate(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)(Function(x) x.Fk_Matricula = pkMatricula))

                If avm IsNot Nothing Then
                    pkSit = avm.Fk_AvaliacaoMatricula
                End If

                'PAT
                Dim habSec As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(identAluno.Pk_IdentAluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
                Dim PAT As Integer = 0
                ' The active secondary qualification supplies PAT. Its value goes through CDouble
                ' and is then stored in an Integer by VB's implicit conversion.
                If habSec IsNot Nothing Then PAT = utils.CDouble(habSec.Pat)

                For Each dtOfertas In lDisciplinas
                    Dim tipoDisciplinaID As Integer = 0

                    Dim tds As New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, dtOfertas.FK_MatrizCurricular)
                    ' tipoDisciplinaID stays 0 when no correspondence row exists for the
                    ' curricular matrix. It is part of every absence and grade filter below, so
                    ' those rows must carry the same type.
                    If tds IsNot Nothing AndAlso tds.Pk_CorrespondenciaTipoDisciplina <> 0 Then tipoDisciplinaID = tds.Fk_TipoDisciplina


                    'exames
                    'FJ
                    Dim sitDisc As String = "--"

                    Dim faltasJust As Integer = 0
                    Dim faltasInjust As Integer = 0
                    Dim cif As Integer = 0
                    Dim cifDisp As String = "--"
                    Dim Avaliacao As String = "--"
                    Dim AvaliacaoDisp As String = "--"
                    Dim alineasDisc As String = "--"
                    Dim isDisciplinaValida As Boolean = False


                    Dim keySitMat As String = pkMatricula & "#" & dtOfertas.FK_OfertaCurricular
                    ' Assigning Nothing to an Integer gives 0, so a missing key leaves pkSitMat at
                    ' 0 and the grades branch is taken.
                    Dim pkSitMat As Integer = Nothing
                    If dMatsSitsDisc.ContainsKey(keySitMat) Then
                        pkSitMat = CInt(dMatsSitsDisc(keySitMat)(0))

                        ' A line situation counts only if its stored date parses. EF situations
                        ' are compared with maxDataSituacaoEF and all others with dataTermo, so a
                        ' situation dated after the relevant limit is ignored for this period.
                        If IsDate(dMatsSitsDisc(keySitMat)(1)) Then
                            Dim dataSituacao As Date = CDate(dMatsSitsDisc(keySitMat)(1))

                            If pkSitMat = 4 Then 'EF
                                'a data da situação tem que ser inferior ou igual à data termo do periódo
                                If maxDataSituacaoEF >= dataSituacao Then
                                    isDisciplinaValida = True
                                End If
                            Else
                                If dataTermo >= dataSituacao Then
                                    isDisciplinaValida = True
                                End If
                            End If


                        End If

                    End If

                    ' Valid line situations 5, 4, 2, 3, 9, 7, 10 and 11 replace the grade with a
                    ' fixed code. Any other case, including an invalid or future-dated situation,
                    ' falls through to read absences and grades.
                    If pkSitMat = 5 And isDisciplinaValida Then
                        Avaliacao = "NF"


                    ElseIf pkSitMat = 4 And isDisciplinaValida Then
                        Avaliacao = "EF"

                        'se estiver ativado eu vou preencher as faltas
                        If mostraFaltasSeExcuidoPorFaltas Then

                            ' The DataTable.Select filter is built by concatenating integer ids.
                            ' All four columns must match the absence row exactly.
                            Dim qFalt As String = "Fk_Matricula = " & pkMatricula &
                             " AND Fk_Disciplina = " & dtOfertas.PK_Disciplina &
                             " AND Fk_GrupoOpcaoDisciplinar = " & dtOfertas.FK_GrupoOpcaoDisciplinar &
                             " AND Fk_TipoDisciplina = " & tipoDisciplinaID
                            Dim lFaltas As DataRow() = dtFaltas.Select(qFalt & " AND Fk_TipoDisciplina = " & tipoDisciplinaID)

                            ' Absence types 1 and 3 both add to the unjustified total and type 4
                            ' adds to the justified total. Other types are ignored. For example,
                            ' rows (1,2), (3,1) and (4,3) give 3 unjustified and 3 justified.
                            For Each dfalta As DataRow In lFaltas

                                Dim Faltas As Integer = utils.TryGetValue(dfalta("Faltas"), 0)
                                Dim pkTipoFalta As Integer = utils.TryGetValue(dfalta("Fk_TipoFalta"), 0)
                                Select Case pkTipoFalta
                                    Case 1
                                        faltasInjust += Faltas
                                    Case 3
                                        faltasInjust += Faltas
                                    Case 4
                                        faltasJust += Faltas
                                End Select
                            Next

                        End If

                    ElseIf pkSitMat = 2 And isDisciplinaValida Then
                        Avaliacao = "AM"

                    ElseIf pkSitMat = 3 And isDisciplinaValida Then
                        Avaliacao = "TR"

                    ElseIf pkSitMat = 9 And isDisciplinaValida Then
                        Avaliacao = "AS"

                    ElseIf pkSitMat = 7 And isDisciplinaValida Then
                        Avaliacao = "MT"


                    ElseIf pkSitMat = 10 And isDisciplinaValida Then
                        Avaliacao = "AB"

                    ElseIf pkSitMat = 11 And isDisciplinaValida Then
                        Avaliacao = "F"


                    Else


                        ' The same matricula, discipline, option group and type filter is used for
                        ' absences here and for grades at the Select further down.
                        Dim q As String = "Fk_Matricula = " & pkMatricula &
                             " AND Fk_Disciplina = " & dtOfertas.PK_Disciplina &
                             " AND Fk_GrupoOpcaoDisciplinar = " & dtOfertas.FK_GrupoOpcaoDisciplinar &
                             " AND Fk_TipoDisciplina = " & tipoDisciplinaID
                        Dim lFaltas As DataRow() = dtFaltas.Select(q & " AND Fk_TipoDisciplina = " & tipoDisciplinaID)

                        For Each dfalta As DataRow In lFaltas

                            Dim Faltas As Integer = utils.TryGetValue(dfalta("Faltas"), 0)
                            Dim pkTipoFalta As Integer = utils.TryGetValue(dfalta("Fk_TipoFalta"), 0)
                            Select Case pkTipoFalta
                                Case 1
                                    faltasInjust += Faltas
                                Case 3
                                    faltasInjust += Faltas
                                Case 4
                                    faltasJust += Faltas
                            End Select
                        Next


                        ' When a student has several grade rows for the discipline, each row
                        ' processed in turn can overwrite Avaliacao, alineasDisc, cifDisp and
                        ' AvaliacaoDisp. The last row with a value therefore decides what is
                        ' shown.
                        Dim lNotas As DataRow() = dtNotas.Select(q)

                        For Each dnotas As DataRow In lNotas
                            'PartialNota
                            Dim nota As String = DataRows.Try(dnotas, "ValorNota")
                            Dim alineaID As Integer = utils.TryGetValue(dnotas("Fk_Alinea"), 0)
                            Dim lmnID As Integer = utils.TryGetValue(dnotas("PK_LinhaMatriculaNota"), 0)

                            ' An empty ValorNota leaves the previous Avaliacao unchanged, which is
                            ' "--" if no row had a value.
                            If nota <> "" Then
                                Dim notaTexto As String = utils.TryGetValue(dnotas("DescricaoNota"), "")
                                Avaliacao = nota

                                'em alguns cenários existem notas v, no cas de averbamentos;
                                If IsNumeric(nota) = False Then
                                    ' A non-numeric grade such as "V" is added to the legend the
                                    ' first time it appears as "V - description". Later entries
                                    ' are joined with "; ".
                                    If lAlineas.Contains(nota) = False Then
                                        If allNotas = "" Then
                                            'a nota apenas é numerica quando é final; o testes não;
                                            allNotas = nota & " - " & notaTexto
                                        Else
                                            allNotas &= "; " & nota & " - " & notaTexto
                                        End If
                                    End If

                                    lAlineas.Add(nota)
                                End If


                            End If

                            'Partial Alinea
                            If alineaID <> 0 Then
                                Dim alineaValor As String = utils.TryGetValue(dnotas("ValorAlinea"), "")
                                Dim alineaTexto As String = utils.TryGetValue(dnotas("DescricaoAlinea"), "")

                                alineasDisc = alineaValor

                                'a alinea existe, vou certificar que o prof não usou a mesma alinea para várias disciplinas
                                If alunosTransferidosProc.Contains(alineaID) = False Then
                                    alunosTransferidosProc.Add(alineaID)

                                    If Trim(alineasAcc) = "" Then
                                        alineasAcc = alineaValor & " » " & alineaTexto
                                    Else
                                        alineasAcc &= "; " & alineaValor & " » " & alineaTexto
                                    End If

                                End If
                            End If


                            'QUERY COM VALOR LINHA DA MATRICULA NOTA SECUNDARIO
                            If lmnID <> 0 Then

                                ' The secondary grade line is loaded by its foreign key to the
                                ' general grade line, which is one query per grade row.
                                Dim lmn As New DALENSINOBASICO.LinhaMatriculaNotasSecundario(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, lmnID)

                                ' With mostraCIFNegativo set, any CIF is shown. Otherwise only
                                ' values above 9 are shown: a CIF of 9 stays "--" and 12 shows
                                ' "12". A CIF of 0 becomes "--" when the row is written.
                                If mostraCIFNegativo Then
                                    cifDisp = IIf(lmn.Nota_Cif = 0, "0", lmn.Nota_Cif.ToString)
                                Else
                                    If lmn.Nota_Cif > 9 Then
                                        cifDisp = IIf(lmn.Nota_Cif = 0, "0", lmn.Nota_Cif.ToString)
                                    End If

                                End If

                                ' Evaluation 1 always hides the CIF, whatever was set above.
                                If lmn.Fk_Avaliacao = 1 Then
                                    AvaliacaoDisp = "P"
                                    cifDisp = "--"
                                ElseIf lmn.Fk_Avaliacao = 2 Then
                                    ' A non-numeric grade counts as 0 here, so it can never reach
                                    ' SP. SP requires turma evaluation 5 and a grade above 7, so 8
                                    ' gives SP and 7 gives NP.
                                    Dim notaAvaliacaoDisp As Double = If(IsNumeric(Avaliacao), utils.CDouble(Avaliacao), 0)
                                    If pkSit = 5 And notaAvaliacaoDisp > 7 Then
                                        AvaliacaoDisp = "SP"
                                    Else
                                        AvaliacaoDisp = "NP"
                                    End If
                                    'Uma vez que a CIF de humanidades nao entra no calculo da media final é, para evitar confusao é apresentado '-- quando o aluno reprova no 10 ou 11ano
                                    If habSec IsNot Nothing Then
                                        Dim habNota As DALIDENT.HabilitacoesSecundarioNota = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).
                                                Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(habSec.Pk_HabilitacoesSecundario).
                                                And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(dtOfertas.PK_Disciplina).
                                                And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(dtOfertas.FK_GrupoOpcaoDisciplinar).
                                                ExecuteSingle(Of DALIDENT.HabilitacoesSecundarioNota)()
                                        If habNota IsNot Nothing Then
                                            Dim digitos = New SecundarioService().DaListaAnosQueDisciplinaNaoTem(habSec.Fk_Curriculo, habNota.Fk_Disciplina, habNota.Fk_TipoDisciplina)
                                            ' The year check runs only when the returned list is
                                            ' empty.
                                            If digitos.Count = 0 Then
                                                Dim tur As New DALENSINOBASICO.Turma(pkTurma)
                                                If tur.Fk_Ano = 15 Then  ' Ano 10
                                                    ' NP is forced when the stored year grade is neither
                                                    ' "E" nor "E)", is below 10, and the current grade
                                                    ' is also below 10. This can replace an SP set
                                                    ' above. For example, a year grade of "8" with a
                                                    ' current grade of 9 gives NP.
                                                    If Not habNota.Nota10Ano.IsIn({"E", "E)"}) And utils.CDouble(habNota.Nota10Ano) < 10 And notaAvaliacaoDisp < 10 Then
                                                        AvaliacaoDisp = "NP"
                                                    End If
                                                ElseIf tur.Fk_Ano = 16 Then 'Ano 11

                                                    If Not habNota.Nota11Ano.IsIn({"E", "E)"}) And utils.CDouble(habNota.Nota11Ano) < 10 And notaAvaliacaoDisp < 10 Then
                                                        AvaliacaoDisp = "NP"
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                    'Estas linhas é para apresentar isoladamente no mapa de resultados finais a CIF dsitrital
                                    If comCifPositivosNasReprov = False Then
                                        cifDisp = "--"
                                    End If
                                ElseIf lmn.Fk_Avaliacao = 3 Then
                                    AvaliacaoDisp = "A"
                                ElseIf lmn.Fk_Avaliacao = 4 Then
                                    AvaliacaoDisp = "NA"
                                    'Caso o aluno tenha media final positiva e pelo menos uma avaliacao negativa ele deixa de ter cif que e agora média
                                    If (IsNumeric(cifDisp) AndAlso utils.CDouble(cifDisp) > 9) And utils.CDouble(Avaliacao) < 8 And comCifPositivosNasReprov = False Then
                                        cifDisp = "--"
                                    End If
                                ElseIf lmn.Fk_Avaliacao = 5 Then
                                    AvaliacaoDisp = "AE"
                                End If

                            End If

                            'QUERY COM VALOR LINHA MATRICULA NOTA GERAL
                            Select Case DataRows.Try(dnotas, "Fk_Avaliacao", 0)
                                Case 1
                                    AvaliacaoDisp = "P"
                                Case 2
                                    AvaliacaoDisp = "NP"
                                Case 3
                                    AvaliacaoDisp = "A"
                                Case 4
                                    AvaliacaoDisp = "NA"
                                Case 5
                                    AvaliacaoDisp = "AE"

                            End Select

                        Next

                    End If

                    If motivoNASujeitoAvaliacao <> "" Then
                        Avaliacao = "--"
                    End If

                    ' For discipline 11 the CIF column shows the same value as the grade column.
                    If dtOfertas.PK_Disciplina = 11 Then
                        cifDisp = Avaliacao
                    End If

                    ' Zero absence totals and a CIF of "0" are written as "--". These six Adds
                    ' must match the FJ, FI, CF, CIF, AV and AL column order.
                    lInfo.Add(IIf(faltasJust = 0, "--", faltasJust))
                    lInfo.Add(IIf(faltasInjust = 0, "--", faltasInjust))
                    lInfo.Add(Avaliacao)
                    lInfo.Add(IIf(cifDisp = "0", "--", cifDisp))
                    lInfo.Add(AvaliacaoDisp)
                    lInfo.Add(alineasDisc)

                Next

                'situacao
                Dim data As Date = DataRows.Try(dr, "DataSituacao", Date.Parse("1900-01-01"))
                Dim sit As String = ""
                Dim pkSituacaoMatricula As Integer = dr("IDSituacao")
                ' Situations 1 and 8 leave the column empty. Any other id must exist in
                ' dHashSitMat, or the indexer throws.
                If pkSituacaoMatricula.IsIn(1, 8) = False Then sit = dHashSitMat(pkSituacaoMatricula).Abreviatura & " - " & data

                ' When VerificaRF is enabled, situation 4 is shown as "RF - dd/mm/yyyy" if the
                ' student was under 18 on the situation date.
                If confEscola.VerificaRF And pkSituacaoMatricula = 4 Then
                    Dim idadeAluno As Integer = New TalroZo.GLOBAL_.UtilService().CalculaIdade(identAluno.Nascimento, data)
                    If idadeAluno < 18 Then
                        sit = "RF - " & data.To_ddmmyyyy_ZeroPadded()
                    End If
                End If

                ' A student in situation 11 dated before the period end is left out of the sheet
                ' entirely, even though the discipline columns were already built.
                If pkSituacaoMatricula = 11 AndAlso DataRows.Try(dr, "DataSituacao", Date.Parse("1900-01-01")) < dataTermo.Date Then Continue For

                If IsDate(data) Then
                    If pkSituacaoMatricula = 4 Then

                        ' For situation 4 the text is dropped only in periods 1 and 2, and only
                        ' when the date is after maxDataSituacaoEF. Other situations are dropped
                        ' when dated after dataTermo.
                        If periodo.IsIn(1, 2) AndAlso maxDataSituacaoEF < data Then
                            sit = ""
                        End If

                    Else
                        If dataTermo < data Then 'as saidas são válidas a partir do termo do periodo; se for futura é omitido
                            sit = ""
                        End If

                    End If
                End If


                ' The three averbamento flags are applied in sequence, so a later matching flag
                ' overwrites the text set by an earlier one. semAverbPositivos shows evaluations
                ' other than ids 1 and 3, and semAverNegativos shows those other than 2, 4 and 5.
                If Not {4, 3, 7, 2}.Contains(pkSituacaoMatricula) Then
                    Dim avalMatricula As DALENSINOBASICO.AvaliacaoMatricula = lAV.Find(New Predicate(Of DALENSINOBASICO.AvaliacaoMatricula)(Function(x) x.Pk_AvaliacaoMatricula = pkSit))
                    If comAverb Then
                        If avalMatricula IsNot Nothing Then sit = avalMatricula.Avaliacao
                    End If

                    If semAverbPositivos Then
                        If avalMatricula IsNot Nothing Then
                            If Not {1, 3}.Contains(avalMatricula.Pk_AvaliacaoMatricula) Then sit = avalMatricula.Avaliacao
                        End If
                    End If

                    If semAverNegativos Then
                        If avalMatricula IsNot Nothing Then
                            If Not {2, 4, 5}.Contains(avalMatricula.Pk_AvaliacaoMatricula) Then sit = avalMatricula.Avaliacao
                        End If
                    End If
                End If


                ' The not-subject-to-evaluation motive takes precedence over every situation and
                ' averbamento text set above.
                If motivoNASujeitoAvaliacao <> "" Then
                    'situação 1
                    sit = motivoNASujeitoAvaliacao
                End If

                lInfo.Add(sit)

                'Num_Processo
                lInfo.Add(identAluno.NumeroProcesso.ToString)

                'Alineas
                lInfo.Add("")

                'LegendaNotas
                lInfo.Add("")

                'PAT
                If eTecnologico Then lInfo.Add(PAT.ToString)


                ' The positional array must contain exactly one value per column. If PAT is added
                ' without eTecnologico, or an Add is left out, Rows.Add fails or shifts the values
                ' into the wrong columns.
                dt.Rows.Add(lInfo.ToArray)

            Next

            dt.AcceptChanges()

            ' Every row receives the same combined legends, which cover all students and
            ' disciplines in the class.
            For Each dr In dt.Rows
                dr("Alineas") = alineasAcc
                dr("LegendaNotas") = allNotas
                dr.AcceptChanges()
            Next

            Dim ordem As String = "Nome"

            ' Alphabetical order takes precedence. Otherwise rows are sorted by process number
            ' when ordemProcesso is set, or by the class number.
            If Not ordenarAlfa Then
                ordem = IIf(ordemProcesso, "Num_Processo", "Num_Matricula")
            End If

            Return GLOBAL_.UtilService.SortDT(Of Integer)(dt, ordem, True)
        End Function

    End Class
End Namespace
