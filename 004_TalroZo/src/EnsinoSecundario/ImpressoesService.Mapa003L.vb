' Builds the table for a class's period map of secondary-school results, with at most one row per
' enrolment. Each row holds, for each subject, two absence counts, an assessment or status code
' and an alinea value, followed by the enrolment status, the process number and two legends shared
' by all rows. A grouped SQL query first picks the class's enrolments. Student identities,
' per-offer line statuses, absences and grades are then loaded in bulk, so the per-student loop
' mostly filters in memory. Legends for non-numeric grades and alineas are built up across all
' students, written onto every row at the end, and the table is then sorted.
Imports InovarDal
Imports InovarDal.DAL.DALBase
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace EnsinoSecundario
    Partial Public Class ImpressoesService

        Public Function ImprimirMapa003L(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal maxDataSituacaoEF As Date, ByVal lDisciplinas As List(Of DTODisciplinasTurma), ByVal ordemProcesso As Boolean, ByVal anoLectivo As Integer, ByVal ordenarAlfa As Boolean, ByVal soMatriculados As Boolean, ByVal comAverb As Boolean, ByVal formatoNome As FormatoNomeAluno, ByVal trancado As Boolean) As DataTable
            Dim us As New GLOBAL_.UtilService
            Dim matService As New MatriculasNovoLayoutService
            Dim mateSecService As New MatriculasService
            Dim fService As New FaltasService()
            Dim utService As New EnsinoBasico.UtilService()

            Dim dtReturn As DataTable
            Dim alineas As New List(Of Integer)
            Dim listString As String = ""
            Dim listaNotas As New List(Of String)
            Dim legendaNotas As String = ""
            Dim dt As New DataTable
            ' The column order must match the order in which lCells is filled below: number and
            ' name first, then four cells per subject, then status, process number and the two
            ' legends.
            dt.Columns.Add("Num_Matricula", GetType(String))
            dt.Columns.Add("Nome", GetType(String))

            ' With nd subjects the table has 2 + 4*nd + 4 columns; for example, 3 subjects give 18
            ' columns.
            Dim nd = lDisciplinas.Count
            For i As Integer = 1 To nd
                dt.Columns.Add("FJ" & i, GetType(String))
                dt.Columns.Add("FI" & i, GetType(String))
                dt.Columns.Add("CF" & i, GetType(String))
                dt.Columns.Add("AL" & i, GetType(String))
            Next
            dt.Columns.Add("Averbamentos", GetType(String))
            dt.Columns.Add("Num_Processo", GetType(Integer))
            dt.Columns.Add("Alineas", GetType(String))
            dt.Columns.Add("LegendaNotas", GetType(String))
            dt.AcceptChanges()

            ' Returns one row for each distinct combination of the grouped enrolment, line and
            ' offer columns, with the latest status date and the lowest class id. Because
            ' enrolment-line columns are grouped, one enrolment can return several rows; the loop
            ' below keeps only the first one.
            Dim strSql As String = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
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
                    New Aggregate(DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy),
                    New Aggregate(DALENSINOBASICO.Matricula.DataMatriculaColumn, "DataMatricula", AggregateFunction.GroupBy)) _
                .From(DALENSINOBASICO.Matricula.Schema) _
                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                .BuildSqlStatement()
            ' The HAVING clause is appended to the built statement and filters on grouped columns:
            ' the offer's class must be the requested class, and the enrolment date must be on or
            ' before the term date.
            strSql &= " HAVING " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & us.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.Columns.DataMatricula, "@dataTermo")
            ' Enrolment lines with status 9 are always excluded. When soMatriculados is set, only
            ' line statuses 1 and 8 remain.
            strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"
            If soMatriculados Then
                strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"
            End If

            ' dataTermo.Date removes the time part, so the enrolment-date comparison works by
            ' whole days.
            Dim t As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataTermo", dataTermo.Date))
            ' The distinct enrolment ids are the keys for all the bulk lookups that follow.
            Dim lIdMats As List(Of Integer) = t.Distinct("PK_Matricula").ToList

            ' The subject ids and the offer ids are both taken from lDisciplinas in the same
            ' order.
            Dim lIdMatDis As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList()
            Dim lIdOff As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList()

            Dim hIdAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(t.Distinct("IDAluno"))
            ' Keys have the form "enrolment#offer". In each value list, item 0 is the line status
            ' and item 1 its date, as read at the subject loop.
            Dim cSC As Dictionary(Of String, List(Of String)) = matService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lIdMats, lIdOff, 1)
            ' Absence rows carry Faltas and Fk_TipoFalta. They are filtered later by enrolment,
            ' subject, option group and subject type.
            Dim fDT As DataTable = fService.DaListaNumeroFaltasPorPeriodoSecundario(lIdMats, dataInicio, dataTermo, lDisciplinas, periodo, pkTurma, False)
            ' Grade rows are filtered with the same keys as the absences. They supply ValorNota,
            ' DescricaoNota, Fk_Alinea, ValorAlinea and DescricaoAlinea.
            Dim dN As DataTable = mateSecService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(lIdMatDis, lIdMats, periodo, pkTurma)
            Dim hSit As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(t.Distinct("IDSituacao"))
            ' Formatted names are keyed by the student pk and read when each row's name cell is
            ' added.
            Dim hNomeAluno As Dictionary(Of Integer, String) = GLOBAL_.AlunoService.GetNomeAlunoFormatado(hIdAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
            ' Loads the configuration row whose Fk_Escola is 1. Only its VerificaRF flag is used,
            ' for the age check further down.
            Dim Configuracoes As New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

            Dim lAvalMats As List(Of DALENSINOBASICO.AvaliacaoMatriculaTurma) = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                .Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(lIdMats) _
                .And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .ExecuteAsCollection(Of DALENSINOBASICO.AvaliacaoMatriculaTurmaCollection)().GetList()
            Dim lAval As List(Of DALENSINOBASICO.AvaliacaoMatricula) = New DALENSINOBASICO.AvaliacaoMatriculaCollection().Load().GetList()


            ' Tracks the enrolments already output. The first query row for an enrolment decides
            ' its ordinal, status and not-assessed values, and any later rows for it are skipped.
            Dim lMatAval As New List(Of Integer)
            For Each r As DataRow In t.Rows
                Dim pkMatricula As Integer = r("PK_Matricula")
                If lMatAval.Contains(pkMatricula) Then
                    Continue For
                End If
                lMatAval.Add(pkMatricula)
                ' Every student id from the query must be present in hIdAlunos; a missing one
                ' throws KeyNotFoundException.
                Dim aluno As DALIDENT.IdentAluno = hIdAlunos(r("IDAluno"))

                Dim lCells As New List(Of String)

                ' The enrolment's ordinal number in the class is the default first cell; it
                ' becomes "0" when the value is null.
                Dim strNumMatAlunoProcesso As String = us.TryGetValue(r("NumeroOrdem"), "0")

                Dim TurmaNaMatrUI As Integer = us.TryGetValue(r("TurmaNaMatricula"), 0)
                ' When the lowest class on the enrolment is not this class, the ordinal is taken
                ' from the MatriculaSecundarioExtra record for this enrolment and class. It falls
                ' back to "0" when no such record exists.
                If pkTurma <> TurmaNaMatrUI Then
                    Dim l As DALENSINOBASICO.MatriculaSecundarioExtra = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema) _
                        .Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                        .And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of DALENSINOBASICO.MatriculaSecundarioExtra)()

                    strNumMatAlunoProcesso = "0"
                    If l IsNot Nothing Then
                        ' nao deveria dar este caso
                        strNumMatAlunoProcesso = l.Numeracao.ToString
                    End If

                End If

                ' When ordemProcesso is set, the student's process number replaces either ordinal.
                If ordemProcesso Then
                    strNumMatAlunoProcesso = aluno.NumeroProcesso.ToString
                End If

                lCells.Add(strNumMatAlunoProcesso)

                lCells.Add(hNomeAluno(aluno.Pk_IdentAluno))

                Dim msgNaoAvalCausa As String = ""
                ' A not-assessed enrolment gets its motive text. A non-empty text later forces
                ' every subject cell to "--" and replaces the status column.
                If us.TryGetValue(r("NaoAvaliacao"), False) Then
                    Dim motivo As New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(us.TryGetValue(r("IDNaoAval"), 0))
                    msgNaoAvalCausa = motivo.Motivo
                End If

                For Each D As DTODisciplinasTurma In lDisciplinas
                    Dim pkTipoDisciplina As Integer = 0
                    ' This query runs once per student and subject. pkTipoDisciplina stays 0 when
                    ' no correspondence exists for the subject's curricular matrix, and that 0 is
                    ' then part of the absence and grade filters.
                    Dim corrTDisc As New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, D.FK_MatrizCurricular)
                    If corrTDisc IsNot Nothing AndAlso corrTDisc.Pk_CorrespondenciaTipoDisciplina <> 0 Then
                        pkTipoDisciplina = corrTDisc.Fk_TipoDisciplina
                    End If
                    Dim avaliacao As String = "--"
                    Dim fInjust As Integer = 0
                    Dim fjust As Integer = 0
                    Dim Situacao As Integer = 0
                    Dim dataFimNF As String = "--"

                    Dim situacaoValida As Boolean = False

                    ' The key must match cSC's format; for example, enrolment 120 and offer 45
                    ' give "120#45".
                    Dim chaveSC As String = pkMatricula & "#" & D.FK_OfertaCurricular
                    If cSC.ContainsKey(chaveSC) Then
                        Situacao = cSC(chaveSC)(0)
                        ' A line status counts only if its date parses and is not after the
                        ' cutoff: maxDataSituacaoEF for status 4, dataTermo for any other status.
                        ' For example, with a term date of 31 March, a status dated 2 April is
                        ' ignored, and the subject falls through to the grade branch.
                        If IsDate(cSC(chaveSC)(1)) Then
                            Dim tempDate As Date = cSC(chaveSC)(1)
                            If Situacao = 4 Then
                                If Not (maxDataSituacaoEF < tempDate) Then
                                    situacaoValida = True
                                End If
                            Else
                                If Not (dataTermo < tempDate) Then
                                    situacaoValida = True
                                End If
                            End If
                        End If
                    End If

                    ' A valid line status becomes a fixed code. Status 4 also counts absences. An
                    ' unknown status, or one that is invalid for its date, goes to the final
                    ' branch, which counts absences and reads the grades.
                    If Situacao = 5 And situacaoValida Then
                        avaliacao = "NF"
                    ElseIf Situacao = 4 And situacaoValida Then
                        avaliacao = "EF"
                        Dim filtro As String = "Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & D.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & D.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & pkTipoDisciplina
                        Dim rows() As DataRow = fDT.Select(filtro & " AND Fk_TipoDisciplina = " & pkTipoDisciplina)
                        For Each rowFalta As DataRow In rows
                            Dim nir As Integer = us.TryGetValue(rowFalta("Faltas"), 0)
                            ' Absence types 1 and 3 add to fjust and type 4 adds to fInjust; any
                            ' other type is ignored.
                            Select Case us.TryGetValue(rowFalta("Fk_TipoFalta"), 0)
                                Case 1
                                    fjust += nir
                                Case 3
                                    fjust += nir
                                Case 4
                                    fInjust += nir
                            End Select
                        Next
                    ElseIf Situacao = 2 And situacaoValida Then
                        avaliacao = "AM"
                    ElseIf Situacao = 3 And situacaoValida Then
                        avaliacao = "TR"
                    ElseIf Situacao = 9 And situacaoValida Then
                        avaliacao = "AS"
                    ElseIf Situacao = 7 And situacaoValida Then
                        avaliacao = "MT"
                    ElseIf Situacao = 10 And situacaoValida Then
                        avaliacao = "AB"
                    ElseIf Situacao = 11 And situacaoValida Then
                        avaliacao = "F"
                    Else
                        ' The same filter string is used for both the absence rows and the grade
                        ' rows of this subject.
                        Dim filtro As String = "Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & D.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & D.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & pkTipoDisciplina
                        Dim rows() As DataRow = fDT.Select(filtro & " AND Fk_TipoDisciplina = " & pkTipoDisciplina)
                        For Each rowFalta As DataRow In rows
                            Dim nir As Integer = us.TryGetValue(rowFalta("Faltas"), 0)
                            Select Case us.TryGetValue(rowFalta("Fk_TipoFalta"), 0)
                                Case 1
                                    fjust += nir
                                Case 3
                                    fjust += nir
                                Case 4
                                    fInjust += nir
                            End Select
                        Next
                        'encontrar notas no dn
                        Dim rowsNotas() As DataRow = dN.Select(filtro)
                        ' When several grade rows match, the last non-empty ValorNota becomes the
                        ' cell. A non-numeric grade adds "grade - description" to the shared
                        ' legend the first time it is seen.
                        For Each rN As DataRow In rowsNotas
                            Dim nota As String = DataRows.Try(rN, "ValorNota")
                            Dim alinea As Integer = us.TryGetValue(rN("Fk_Alinea"), 0)

                            If nota <> "" Then
                                Dim descNota As String = us.TryGetValue(rN("DescricaoNota"), "")
                                avaliacao = nota
                                If Not IsNumeric(nota) Then
                                    If Not listaNotas.Contains(nota) Then
                                        If legendaNotas = "" Then
                                            legendaNotas = nota & " - " & descNota
                                        Else
                                            legendaNotas &= "; " & nota & " - " & descNota
                                        End If
                                    End If
                                    listaNotas.Add(nota)
                                End If
                            End If

                            ' A non-zero alinea puts its ValorAlinea text into this subject's AL
                            ' cell. New alinea ids append "ValorAlinea » DescricaoAlinea" to the
                            ' shared list written to every row.
                            If alinea <> 0 Then
                                Dim desc_alinea As String = us.TryGetValue(rN("ValorAlinea"), "")
                                Dim Valor_alinea As String = us.TryGetValue(rN("DescricaoAlinea"), "")


                                dataFimNF = desc_alinea
                                If Not alineas.Contains(alinea) Then
                                    alineas.Add(alinea)

                                    If Trim(listString) = "" Then
                                        listString = desc_alinea & " » " & Valor_alinea
                                    Else
                                        listString &= "; " & desc_alinea & " » " & Valor_alinea
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' An assessment that is blank after trimming becomes "--" only when trancado
                    ' is set.
                    If Trim(avaliacao) = "" Then
                        If trancado Then
                            avaliacao = "--"
                        End If
                    End If
                    If msgNaoAvalCausa <> "" Then
                        avaliacao = "--"
                    End If
                    ' These four cells go into this subject's FJ, FI, CF and AL columns in that
                    ' order. A zero count is shown as "--".
                    lCells.Add(If(fInjust = 0, "--", CStr(fInjust)))
                    lCells.Add(If(fjust = 0, "--", CStr(fjust)))
                    lCells.Add(avaliacao)
                    lCells.Add(dataFimNF)

                Next

                ' DataSituacao is the maximum status date from the query; a null becomes 1 January
                ' 1900.
                Dim dataSit As Date = DataRows.Try(Of Date)(r, "DataSituacao", New Date(1900, 1, 1))
                Dim designSituac As String = ""

                Dim situacao2 As Integer = r("IDSituacao")
                ' Statuses 1 and 8 show no status text. Every other status shows its abbreviation
                ' and date.
                If Not situacao2.IsIn({1, 8}) Then
                    designSituac = hSit(situacao2).Abreviatura & " - " & dataSit
                End If

                ' When the configuration's VerificaRF is set and the status is 4, a student under
                ' 18 on the status date is shown as "RF - dd/mm/yyyy" instead.
                If Configuracoes.VerificaRF And situacao2 = 4 Then
                    Dim idade As Integer = New GLOBAL_.UtilService().CalculaIdade(aluno.Nascimento, dataSit)
                    If idade < 18 Then
                        designSituac = "RF - " & dataSit.To_ddmmyyyy_ZeroPadded()
                    End If
                End If

                ' A status-11 enrolment whose status date is before the term date gets no row at
                ' all, even though its subject cells have already been computed.
                If situacao2 = 11 Then
                    If DataRows.Try(Of Date)(r, "DataSituacao", New Date(1900, 1, 1)) < dataTermo Then
                        Continue For
                    End If
                End If

                ' A status date after the cutoff hides the status text. For status 4 this applies
                ' only in periods 1 and 2, against maxDataSituacaoEF; every other status is
                ' checked against dataTermo.
                If IsDate(dataSit) Then
                    If situacao2 = 4 Then
                        If periodo.IsIn({1, 2}) Then
                            If maxDataSituacaoEF < dataSit Then
                                designSituac = ""
                            End If
                        End If
                    Else
                        If dataTermo < dataSit Then
                            designSituac = ""
                        End If
                    End If
                End If

                ' The not-assessed motive overrides any status text set above.
                If msgNaoAvalCausa <> "" Then
                    designSituac = msgNaoAvalCausa
                End If

                ' Skipped for statuses 4, 3, 2 and 7. Otherwise, when comAverb is set, the
                ' enrolment's link for this class leads to an AvaliacaoMatricula whose text
                ' replaces the status. If there is no link, pk 0 is searched for.
                If Not {4, 3, 2, 7}.Contains(situacao2) Then
                    Dim pkAvaliacaoMatricula As Integer = 0
                    Dim matr As DALENSINOBASICO.AvaliacaoMatriculaTurma = lAvalMats.Find(Function(x) x.Fk_Matricula = pkMatricula)
                    If matr IsNot Nothing Then
                        pkAvaliacaoMatricula = matr.Fk_AvaliacaoMatricula
                    End If
                    Dim averb As DALENSINOBASICO.AvaliacaoMatricula = lAval.Find(Function(x) x.PK_AvaliacaoMatricula = pkAvaliacaoMatricula)

                    If comAverb Then
                        If averb IsNot Nothing Then
                            designSituac = averb.Avaliacao
                        End If
                    End If
                End If

                ' These cells fill Averbamentos and Num_Processo, which converts the text to
                ' Integer. The two empty strings hold the places of the legend columns until all
                ' students are processed.
                lCells.Add(designSituac)
                lCells.Add(aluno.NumeroProcesso.ToString)
                lCells.Add("")
                lCells.Add("")
                dt.Rows.Add(lCells.ToArray)
            Next

            dt.AcceptChanges()

            ' The legends are complete only after the student loop, so the same alinea and grade
            ' legend text is written onto every row here.
            For Each R As DataRow In dt.Rows
                R("Alineas") = listString
                R("LegendaNotas") = legendaNotas
                R.AcceptChanges()
            Next R

            ' The sort column is Nome when ordenarAlfa is set; otherwise it is Num_Processo or
            ' Num_Matricula, depending on ordemProcesso.
            Dim campoOrLastDT As String = "Nome"
            If Not ordenarAlfa Then
                campoOrLastDT = If(ordemProcesso, "Num_Processo", "Num_Matricula")
            End If

            ' The table returned is the one SortDT produces from the chosen column.
            dtReturn = GLOBAL_.UtilService.SortDT(Of Integer)(dt, campoOrLastDT, True)
            Return dtReturn
        End Function

    End Class
End Namespace
