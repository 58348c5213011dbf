' Builds the rows of a printable map for one secondary-school class, with one row per enrolment.
' Each row holds justified absences, unjustified absences and a classification for every subject
' given, followed by an annotation, the process number and two legend columns. ImprimirMapa003
' first queries the class's enrolments and then loads absences, grades, line situations and
' assessments in bulk through other services. It walks each enrolment once, deciding per subject
' whether an effective situation code replaces the grade. Legends for alíneas, non-numeric grades
' and enrolment situations grow in shared local strings while rows are built, and are copied into
' every row only after the loop. The obsolete ImprimirMapa003L overload resolves period dates from
' the class configuration and delegates to an overload that takes them explicitly.
Imports MilaLia.Core.Extensions
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Impressao
Imports TalroZo.GLOBAL_
Imports InovarDal.DALENSINOBASICO
Imports SubSonic

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

#Region "Mapa003"

    ''' <summary>
    ''' Returns the table sorted by name, process number or enrolment number. dataTermo bounds which
    ''' enrolments are read and which situation dates take effect, while maxDataSituacaoEF is a
    ''' separate cut-off applied only to situation code 4. Column order is fixed: two leading
    ''' columns, three per subject in lDisciplinas order, then four trailing ones. Every row array
    ''' built below must match that order exactly.
    ''' </summary>
    Public Function ImprimirMapa003(pkTurma As Integer, periodo As Integer, dataInicio As DateTime, dataTermo As DateTime, maxDataSituacaoEF As DateTime, lDisciplinas As List(Of DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, soMatriculados As Boolean, formatoNome As FormatoNomeAluno, trancado As Boolean, preencherAverbamentos As Boolean) As DataTable
        Dim utilGlobal As New TalroZo.GLOBAL_.UtilService()
        Dim svcMatriculasNovoLayout As New TalroZo.EnsinoBasico.MatriculasNovoLayoutService()
        Dim svcMatriculas As New MatriculasService()
        Dim svcFaltas As New FaltasService()
        Dim alineasUsadas As New List(Of Integer)
        Dim legendaAlineas As String = ""
        Dim notasUsadas As New List(Of String)
        Dim legendaNotas As String = ""
        Dim tabela As New DataTable()
        tabela.Columns.Add("Num_Matricula", GetType(String))
        tabela.Columns.Add("Nome", GetType(String))

        ' Columns are suffixed 1..N in lDisciplinas order, so two subjects give FJ1, FI1, CF1,
        ' FJ2, FI2, CF2. The subject loop below appends its values in the same FJ, FI, CF order.
        For indice As Integer = 1 To lDisciplinas.Count
            tabela.Columns.Add("FJ" & CStr(indice), GetType(String))
            tabela.Columns.Add("FI" & CStr(indice), GetType(String))
            tabela.Columns.Add("CF" & CStr(indice), GetType(String))
        Next
        tabela.Columns.Add("Averbamentos", GetType(String))
        tabela.Columns.Add("Num_Processo", GetType(Integer))
        tabela.Columns.Add("Alineas", GetType(String))
        tabela.Columns.Add("LegendaNotas", GetType(String))
        tabela.AcceptChanges()

        ' Groups by enrolment together with the line situation and transit columns, so one
        ' enrolment can come back as several rows when its lines differ; the main loop keeps only
        ' the first. DataSituacao takes the latest date in the group, and TurmaNaMatricula takes
        ' the lowest class id.
        Dim sql As String = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                                      New Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.Min),
                                      New Aggregate(LinhaMatricula.TransitaAnoColumn, "Transita", AggregateFunction.GroupBy),
                                      New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                                      New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy),
                                      New Aggregate(Matricula.DataMatriculaColumn, "DataMatricula", AggregateFunction.GroupBy)) _
            .From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .BuildSqlStatement()
        ' Filtering is appended as a HAVING clause on the grouped statement. It keeps offers of
        ' this class and enrolments dated on or before the end date, using the util helper's date
        ' comparison.
        sql = sql & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & utilGlobal.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo")
        ' Lines with situation code 9 are always excluded; with soMatriculados only codes 1 and 8
        ' remain.
        sql = sql & " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"
        If soMatriculados Then sql = sql & " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"

        ' Both values are bound as parameters. The end date is cut to its date part, so a time of
        ' day on dataTermo does not move the cut-off.
        Dim dtMatriculas As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql,
                                                              MilaLia.Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                                                              MilaLia.Core.SQL.Parameter(Of DateTime)("dataTermo", dataTermo.Date))

        ' The distinct enrolment ids drive every bulk load below, so each service is called once
        ' for the whole class rather than once per student.
        Dim lMatriculas As List(Of Integer) = MilaLia.Core.Extensions.Data.DataTables.Distinct(dtMatriculas, "PK_Matricula").ToList()
        ' Subject ids feed the grade query and offer ids feed the line-situation query, both taken
        ' in lDisciplinas order.
        Dim lPkDisciplinas As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList()
        Dim lOfertas As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList()
        Dim hashAlunos As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(MilaLia.Core.Extensions.Data.DataTables.Distinct(dtMatriculas, "IDAluno"))
        ' Keys are the enrolment id, "#", then the offer id (e.g. 512#37). Each value holds the
        ' line situation code at index 0 and its date at index 1, as read in the subject loop.
        Dim situacoesLinhas As Dictionary(Of String, List(Of String)) = svcMatriculasNovoLayout.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertas, 1)
        Dim dtFaltas As DataTable = svcFaltas.DaListaNumeroFaltasPorPeriodoSecundario(lMatriculas, dataInicio, dataTermo, lDisciplinas, periodo, pkTurma, False)
        Dim dtNotas As DataTable = svcMatriculas.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(lPkDisciplinas, lMatriculas, periodo, pkTurma)
        ' Seeded with the enrolment-level situations returned by the query. Codes 4, 2 and 10 may
        ' be added later when a subject line carries them, so the final legend loop also sees
        ' them.
        Dim hashSituacoes As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula) = TalroZo.EnsinoBasico.UtilService.HashSituacao(MilaLia.Core.Extensions.Data.DataTables.Distinct(dtMatriculas, "IDSituacao"))
        Dim situacoesNaLegenda As New List(Of Integer)
        ' Names are formatted once per student according to formatoNome and keyed by IdentAluno
        ' id; each row picks its name from here.
        Dim nomesAlunos As Dictionary(Of Integer, String) = TalroZo.GLOBAL_.AlunoService.GetNomeAlunoFormatado(hashAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
        ' Loaded by matching Fk_Escola to 1. Only its VerificaRF flag is read, when deciding the
        ' annotation for situation code 4.
        Dim config As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
        Dim lAvaliacoesTurma As List(Of AvaliacaoMatriculaTurma) = DB.Select().From(AvaliacaoMatriculaTurma.Schema) _
            .Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(lMatriculas) _
            .And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma) _
            .ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)().GetList()
        ' Every AvaliacaoMatricula is loaded unfiltered, so the per-row lookup by
        ' Pk_AvaliacaoMatricula stays in memory.
        Dim lAvaliacoes As List(Of AvaliacaoMatricula) = New AvaliacaoMatriculaCollection().Load().GetList()
        Dim matriculasProcessadas As New List(Of Integer)

        For Each linha As DataRow In dtMatriculas.Rows
            Dim pkMatricula As Integer = CInt(linha("PK_Matricula"))
            ' Only the first row of each PK_Matricula is used. Its IDSituacao, NaoAvaliacao and
            ' dates therefore decide the annotation for that enrolment.
            If Not matriculasProcessadas.Contains(pkMatricula) Then
                matriculasProcessadas.Add(pkMatricula)
                Dim aluno As InovarDal.DALIDENT.IdentAluno = hashAlunos(CInt(linha("IDAluno")))
                Dim valores As New List(Of String)
                ' NumeroOrdem falls back to "0" when the column is null.
                Dim numero As String = utilGlobal.TryGetValue(Of String)(linha("NumeroOrdem"), "0")
                Dim turmaNaMatricula As Integer = utilGlobal.TryGetValue(Of Integer)(linha("TurmaNaMatricula"), 0)
                ' When the enrolment's lowest class id differs from this class, the order number
                ' comes from the MatriculaSecundarioExtra record for this class, or "0" when there
                ' is none.
                If Not pkTurma = turmaNaMatricula Then
                    Dim extra As MatriculaSecundarioExtra = DB.Select().From(MatriculaSecundarioExtra.Schema) _
                        .Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                        .And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                        .ExecuteSingle(Of MatriculaSecundarioExtra)()
                    numero = "0"
                    If extra IsNot Nothing Then numero = extra.Numeracao.ToString()
                End If
                ' Ordering by process number overrides any order number taken above.
                If ordemProcesso Then numero = aluno.NumeroProcesso.ToString()
                valores.Add(numero)
                valores.Add(nomesAlunos(aluno.Pk_IdentAluno))

                Dim motivoNaoAval As String = ""
                ' For an enrolment flagged as not subject to evaluation, the reason text is kept.
                ' It later forces every classification to "--" and replaces the annotation.
                If utilGlobal.TryGetValue(Of Boolean)(linha("NaoAvaliacao"), False) Then
                    Dim motivo As New MotivoNaoSujeitoAvaliacao(utilGlobal.TryGetValue(Of Integer)(linha("IDNaoAval"), 0))
                    motivoNaoAval = motivo.Motivo
                End If

                For Each disciplina As DTODisciplinasTurma In lDisciplinas
                    Dim tipoDisciplina As Integer = 0
                    ' tipoDisciplina stays 0 when no correspondence row exists for the subject's
                    ' curricular matrix, shown by primary key 0. The value is part of both the
                    ' absence filter and the grade filter.
                    Dim correspondencia As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, disciplina.FK_MatrizCurricular)
                    If correspondencia IsNot Nothing AndAlso correspondencia.Pk_CorrespondenciaTipoDisciplina <> 0 Then tipoDisciplina = correspondencia.Fk_TipoDisciplina

                    Dim classificacao As String = "--"
                    Dim faltasJustificadas As Integer = 0
                    Dim faltasInjustificadas As Integer = 0
                    Dim situacaoLinha As Integer = 0
                    Dim dataSituacaoLinha As DateTime
                    Dim situacaoEfectiva As Boolean = False
                    ' A line situation counts only when its date is on or before the cut-off:
                    ' maxDataSituacaoEF for code 4 and dataTermo for every other code. For
                    ' example, a code 3 dated one day after dataTermo is not effective, so the
                    ' subject falls through to normal absences and grades.
                    Dim chave As String = CStr(pkMatricula) & "#" & CStr(disciplina.FK_OfertaCurricular)
                    If situacoesLinhas.ContainsKey(chave) Then
                        situacaoLinha = CInt(situacoesLinhas(chave)(0))
                        If IsDate(situacoesLinhas(chave)(1)) Then
                            dataSituacaoLinha = CDate(situacoesLinhas(chave)(1))
                            If situacaoLinha = 4 Then
                                If Not maxDataSituacaoEF < dataSituacaoLinha Then situacaoEfectiva = True
                            Else
                                If Not dataTermo < dataSituacaoLinha Then situacaoEfectiva = True
                            End If
                        End If
                    End If

                    ' Each effective situation code replaces the grade with a fixed label. Codes
                    ' without a branch, or situations not yet effective, reach the Else and read
                    ' real absences and grades.
                    If situacaoLinha = 5 And situacaoEfectiva Then
                        classificacao = "NF"
                    ElseIf situacaoLinha = 4 And situacaoEfectiva Then
                        ' Adding code 4 here makes it appear in the legend loop after all rows are
                        ' built. IsNew guards against a code with no stored record.
                        If Not hashSituacoes.ContainsKey(situacaoLinha) Then
                            Dim situacaoEF As New InovarDal.DALMISI.SituacaoMatricula(situacaoLinha)
                            If Not situacaoEF.IsNew Then hashSituacoes.Add(situacaoLinha, situacaoEF)
                        End If
                        classificacao = "EF"
                        ' For code 4, absences are recounted from dataInicio up to the situation
                        ' date instead of the period end. Types 1 and 3 are summed as unjustified,
                        ' using at most the first two rows, and type 4 is taken as justified.
                        Dim dtFaltasExclusao As DataTable = svcFaltas.DaFaltasParaExclusao(pkMatricula, disciplina.PK_Disciplina, disciplina.FK_GrupoOpcaoDisciplinar, tipoDisciplina, dataInicio, dataSituacaoLinha, pkTurma)
                        Dim rowsInjustificadas As DataRow() = dtFaltasExclusao.Select("Fk_TipoFalta IN (1, 3)")
                        Dim rowsJustificadas As DataRow() = dtFaltasExclusao.Select("Fk_TipoFalta = 4")
                        If rowsInjustificadas.Length > 0 Then
                            faltasInjustificadas = MilaLia.Core.Extensions.Data.DataRows.Try(rowsInjustificadas(0), "Faltas", 0)
                            If rowsInjustificadas.Length > 1 Then faltasInjustificadas = faltasInjustificadas + MilaLia.Core.Extensions.Data.DataRows.Try(rowsInjustificadas(1), "Faltas", 0)
                        End If
                        If rowsJustificadas.Length > 0 Then faltasJustificadas = MilaLia.Core.Extensions.Data.DataRows.Try(rowsJustificadas(0), "Faltas", 0)
                    ElseIf situacaoLinha = 2 And situacaoEfectiva Then
                        If Not hashSituacoes.ContainsKey(situacaoLinha) Then
                            Dim situacaoAM As New InovarDal.DALMISI.SituacaoMatricula(situacaoLinha)
                            If Not situacaoAM.IsNew Then hashSituacoes.Add(situacaoLinha, situacaoAM)
                        End If
                        classificacao = "AM"
                    ElseIf situacaoLinha = 3 And situacaoEfectiva Then
                        classificacao = "TR"
                    ElseIf situacaoLinha = 9 And situacaoEfectiva Then
                        classificacao = "AS"
                    ElseIf situacaoLinha = 7 And situacaoEfectiva Then
                        classificacao = "MT"
                    ElseIf situacaoLinha = 10 And situacaoEfectiva Then
                        If Not hashSituacoes.ContainsKey(situacaoLinha) Then
                            Dim situacaoAB As New InovarDal.DALMISI.SituacaoMatricula(situacaoLinha)
                            If Not situacaoAB.IsNew Then hashSituacoes.Add(situacaoLinha, situacaoAB)
                        End If
                        classificacao = "AB"
                    ElseIf situacaoLinha = 11 And situacaoEfectiva Then
                        classificacao = "F"
                    Else
                        ' Selects this enrolment's rows for this subject, option group and subject
                        ' type. The same filter is reused to select the grade rows below.
                        Dim filtro As String = "Fk_Matricula = " & CStr(pkMatricula) & " AND Fk_Disciplina = " & CStr(disciplina.PK_Disciplina) & " AND Fk_GrupoOpcaoDisciplinar = " & CStr(disciplina.FK_GrupoOpcaoDisciplinar) & " AND Fk_TipoDisciplina = " & CStr(tipoDisciplina)
                        Dim rowsFaltas As DataRow() = dtFaltas.Select(filtro & " AND Fk_TipoDisciplina = " & CStr(tipoDisciplina))
                        ' Absence types 1 and 3 add to the unjustified count and type 4 to the
                        ' justified count; other types are ignored. For example, rows of (type 1,
                        ' 2), (type 3, 1) and (type 4, 5) give FI 3 and FJ 5.
                        For Each rowFalta As DataRow In rowsFaltas
                            Dim numFaltas As Integer = utilGlobal.TryGetValue(Of Integer)(rowFalta("Faltas"), 0)
                            Select Case utilGlobal.TryGetValue(Of Integer)(rowFalta("Fk_TipoFalta"), 0)
                                Case 1
                                    faltasInjustificadas = faltasInjustificadas + numFaltas
                                Case 3
                                    faltasInjustificadas = faltasInjustificadas + numFaltas
                                Case 4
                                    faltasJustificadas = faltasJustificadas + numFaltas
                            End Select
                        Next

                        Dim rowsNotas As DataRow() = dtNotas.Select(filtro)
                        ' If several grade rows match, the last one processed wins. A non-empty
                        ' ValorNota takes priority over an alínea. Non-numeric grades enter the
                        ' notes legend once as "value - description", and alíneas enter once per
                        ' id as "value » description", each joined by "; ".
                        For Each rowNota As DataRow In rowsNotas
                            Dim valorNota As String = MilaLia.Core.Extensions.Data.DataRows.Try(rowNota, "ValorNota")
                            Dim fkAlinea As Integer = utilGlobal.TryGetValue(Of Integer)(rowNota("Fk_Alinea"), 0)
                            If valorNota <> "" Then
                                Dim descricaoNota As String = utilGlobal.TryGetValue(Of String)(rowNota("DescricaoNota"), "")
                                classificacao = valorNota
                                If Not IsNumeric(valorNota) Then
                                    If Not notasUsadas.Contains(valorNota) Then
                                        If legendaNotas = "" Then
                                            legendaNotas = valorNota & " - " & descricaoNota
                                        Else
                                            legendaNotas = legendaNotas & "; " & valorNota & " - " & descricaoNota
                                        End If
                                    End If
                                    notasUsadas.Add(valorNota)
                                End If
                            ElseIf fkAlinea <> 0 Then
                                Dim valorAlinea As String = utilGlobal.TryGetValue(Of String)(rowNota("ValorAlinea"), "")
                                Dim descricaoAlinea As String = utilGlobal.TryGetValue(Of String)(rowNota("DescricaoAlinea"), "")
                                classificacao = valorAlinea
                                If Not alineasUsadas.Contains(fkAlinea) Then
                                    alineasUsadas.Add(fkAlinea)
                                    If Trim(legendaAlineas) = "" Then
                                        legendaAlineas = valorAlinea & " » " & descricaoAlinea
                                    Else
                                        legendaAlineas = legendaAlineas & "; " & valorAlinea & " » " & descricaoAlinea
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' An empty classification becomes "--" only when trancado is set, while a
                    ' reason for non-evaluation forces "--" in every case.
                    If Trim(classificacao) = "" AndAlso trancado Then classificacao = "--"
                    If motivoNaoAval <> "" Then classificacao = "--"
                    ' Zero absences print as "--", so these cells never show 0.
                    valores.Add(If(faltasJustificadas = 0, "--", CStr(faltasJustificadas)))
                    valores.Add(If(faltasInjustificadas = 0, "--", CStr(faltasInjustificadas)))
                    valores.Add(classificacao)
                Next

                ' DataSituacao falls back to a fixed early date when the column is null.
                Dim dataSituacao As DateTime = MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(linha, "DataSituacao", New DateTime(1900, 1, 1))
                Dim averbamento As String = ""
                Dim idSituacao As Integer = CInt(linha("IDSituacao"))
                ' Codes 1 and 8 get no annotation. Any other code is looked up in hashSituacoes,
                ' which holds it because the dictionary was seeded from IDSituacao, and is
                ' formatted as abbreviation, " - ", then the date.
                If Not MilaLia.Core.Extensions.Collections.Lists.IsIn(idSituacao, New Integer() {1, 8}) Then averbamento = hashSituacoes(idSituacao).Abreviatura & " - " & CStr(dataSituacao)
                ' With VerificaRF on, a code 4 for a student under 18 on the situation date is
                ' relabelled "RF - " followed by the zero-padded date.
                If config.VerificaRF And idSituacao = 4 Then
                    Dim idade As Integer = New TalroZo.GLOBAL_.UtilService().CalculaIdade(aluno.Nascimento, dataSituacao)
                    If idade < 18 Then averbamento = "RF - " & dataSituacao.To_ddmmyyyy_ZeroPadded()
                End If
                ' Code 11 enrolments whose situation date falls before the end date are left out
                ' of the table entirely, even though their subject values were already built.
                If idSituacao = 11 AndAlso MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(linha, "DataSituacao", New DateTime(1900, 1, 1)) < dataTermo.Date Then
                    Continue For
                End If
                If IsDate(dataSituacao) Then
                    ' A situation dated after its cut-off clears the annotation. Code 4 uses
                    ' maxDataSituacaoEF and only for periods 1 and 2; every other code uses
                    ' dataTermo.
                    If idSituacao = 4 Then
                        If MilaLia.Core.Extensions.Collections.Lists.IsIn(periodo, New Integer() {1, 2}) AndAlso maxDataSituacaoEF < dataSituacao Then averbamento = ""
                    Else
                        If dataTermo < dataSituacao Then averbamento = ""
                    End If
                End If
                ' Only situations that end up annotated on some row are added to the legend here,
                ' once each.
                If Not String.IsNullOrEmpty(averbamento) Then
                    If Not situacoesNaLegenda.Contains(idSituacao) Then
                        situacoesNaLegenda.Add(idSituacao)
                        If legendaNotas = "" Then
                            legendaNotas = hashSituacoes(idSituacao).Abreviatura & " - " & hashSituacoes(idSituacao).Descricao
                        Else
                            legendaNotas = legendaNotas & "; " & hashSituacoes(idSituacao).Abreviatura & " - " & hashSituacoes(idSituacao).Descricao
                        End If
                    End If
                End If
                ' A reason for non-evaluation overrides the situation annotation.
                If motivoNaoAval <> "" Then averbamento = motivoNaoAval
                ' For codes other than 4, 3, 2 and 7, the assessment linked to this enrolment in
                ' this class replaces the annotation when preencherAverbamentos is set.
                ' fkAvaliacao stays 0 when there is no link, so Find then matches only a record
                ' whose key is 0.
                If Not {4, 3, 2, 7}.Contains(idSituacao) Then
                    Dim fkAvaliacao As Integer = 0
                    Dim avaliacaoTurma As AvaliacaoMatriculaTurma = lAvaliacoesTurma.Find(Function(x) x.Fk_Matricula = pkMatricula)
                    If avaliacaoTurma IsNot Nothing Then fkAvaliacao = avaliacaoTurma.Fk_AvaliacaoMatricula
                    Dim avaliacao As AvaliacaoMatricula = lAvaliacoes.Find(Function(x) x.Pk_AvaliacaoMatricula = fkAvaliacao)
                    If preencherAverbamentos Then
                        If avaliacao IsNot Nothing Then averbamento = avaliacao.Avaliacao
                    End If
                End If
                valores.Add(averbamento)
                valores.Add(aluno.NumeroProcesso.ToString())
                ' These are placeholders for Alineas and LegendaNotas. They are filled after all
                ' rows exist, because the legends are still growing while rows are built.
                valores.Add("")
                valores.Add("")
                tabela.Rows.Add(valores.ToArray())
            End If
        Next
        tabela.AcceptChanges()

        ' Every other situation collected in hashSituacoes, except code 1, is appended to the
        ' legend even when no row was annotated with it, such as codes 4, 2 or 10 picked up from
        ' subject lines.
        For Each idSit As Integer In hashSituacoes.Keys
            If idSit = 1 Then Continue For
            If Not situacoesNaLegenda.Contains(idSit) Then
                situacoesNaLegenda.Add(idSit)
                If legendaNotas = "" Then
                    legendaNotas = hashSituacoes(idSit).Abreviatura & " - " & hashSituacoes(idSit).Descricao
                Else
                    legendaNotas = legendaNotas & "; " & hashSituacoes(idSit).Abreviatura & " - " & hashSituacoes(idSit).Descricao
                End If
            End If
        Next

        For Each row As DataRow In tabela.Rows
            row("Alineas") = legendaAlineas
            row("LegendaNotas") = legendaNotas
            ' With preencherAverbamentos off, annotations still feed the legend but are blanked in
            ' the output.
            If Not preencherAverbamentos Then row("Averbamentos") = ""
            row.AcceptChanges()
        Next

        Dim ordenacao As String = "Nome"
        ' Sorts by Nome when ordenarAlfa is set; otherwise sorts by Num_Processo or Num_Matricula
        ' depending on ordemProcesso.
        If Not ordenarAlfa Then ordenacao = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        Return TalroZo.GLOBAL_.UtilService.SortDT(Of Integer)(tabela, ordenacao, True)
    End Function

#End Region

#Region "Mapa003L"

    ''' <summary>
    ''' Usar ImprimirMapa003L com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas  
    ''' </summary>
    ''' <param name="pkTurma"></param>
    ''' <param name="periodo"></param>
    ''' <param name="lDisciplinas"></param>
    ''' <param name="ordemProcesso"></param>
    ''' <param name="faltasPorPeriodo"></param>
    ''' <param name="anoLectivo"></param>
    ''' <param name="lDatasPeriodo">Datas de inicio e fim de cada periodo por ordem</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("Usar ImprimirMapa003L com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas")>
    Public Function ImprimirMapa003L(pkTurma As Integer, periodo As Integer, lDisciplinas As List(Of DTODisciplinasTurma), ordemProcesso As Boolean, faltasPorPeriodo As Boolean, anoLectivo As Integer, lDatasPeriodo As List(Of DateTime), ordenarAlfa As Boolean, soMatriculados As Boolean, comAverb As Boolean, formatoNome As FormatoNomeAluno, trancado As Boolean) As DataTable
        ' Derives the start date, end date and code 4 cut-off from the class's semester or period
        ' configuration and lDatasPeriodo. It then delegates to the overload that takes these
        ' dates explicitly.
        Dim datas = Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, faltasPorPeriodo)

        Return ImprimirMapa003L(pkTurma, periodo, datas.DataInicio, datas.DataTermo, datas.DataMaxSituacaoEF, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, soMatriculados, comAverb, formatoNome, trancado)
    End Function

#End Region
End Class
End Namespace
