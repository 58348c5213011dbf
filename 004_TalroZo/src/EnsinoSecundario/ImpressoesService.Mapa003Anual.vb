' Builds a per-class annual grades map as a DataTable with one row per enrolment, listing each
' discipline's three period grades, its CIF and CF, a situation or annotation text, the process
' number, and two legends. A grouped SubSonic query selects the class's enrolments, and its
' distinct keys drive bulk lookups for identities, per-offer situations, grades with alineas, and
' evaluation records. The main loop then appends values in column order for each enrolment, while
' the shared legend lists fill up across all students. Once every row exists, both legends are
' written into each row and the table is sorted by the chosen key.
Imports i9.relatorios.consulta

Imports System.Collections.Generic
Imports ServiceStack.Text
Imports System.Web.Script.Serialization

Imports System.ServiceModel
Imports System.ServiceModel.Description

Imports System.IdentityModel.Tokens
Imports System.IdentityModel.Selectors
Imports galnevex.Services
Imports SubSonic
Imports MilaLia.Alunos
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_

Namespace EnsinoSecundario

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The order of lDisciplinas fixes the 1-based column index of each discipline.
        ''' ordemProcesso makes the process number both the printed number and the default sort key,
        ''' and ordenarAlfa sorts by name instead.
        ''' </summary>
        Function ImprimirMapa003Anual(pkTurma As Integer, lDisciplinas As List(Of DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean) As DataTable
            Dim uService As New GLOBAL_.UtilService
            Dim mServiceEB As New EnsinoBasico.MatriculasNovoLayoutService
            Dim mServiceES As New EnsinoSecundario.MatriculasService
            Dim utilES As New EnsinoBasico.UtilService
            ' These four accumulators are shared by every student and discipline. They collect the
            ' alinea legend (deduplicated by alinea key) and the free-text grade legend
            ' (deduplicated by text), and both are copied into every row at the end.
            Dim LegALineas As New List(Of Integer) : Dim strLegALineas As String = "" : Dim nrNota As New List(Of String) : Dim strNrNotas As String = ""

            ' Rows are added positionally from linha.ToArray(), so each enrolment must append its
            ' values in exactly this column order: number, name, five per discipline,
            ' Averbamentos, Num_Processo, Alineas, LegendaNotas. Num_Matricula is Int32, so the
            ' number strings appended later must convert to integers.
            Dim dt As New DataTable
            dt.Columns.Add("Num_Matricula", GetType(Int32))
            dt.Columns.Add("Nome", GetType(String))

            ' obter disciplinas da turma
            Dim count As Integer = lDisciplinas.Count
            ' With two disciplines this produces Discp1_1P..Discp1_CF and then
            ' Discp2_1P..Discp2_CF, giving 2 + 10 + 4 = 16 columns in total.
            For i As Integer = 1 To count
                dt.Columns.Add("Discp" & i & "_1P", GetType(String))
                dt.Columns.Add("Discp" & i & "_2P", GetType(String))
                dt.Columns.Add("Discp" & i & "_3P", GetType(String))
                dt.Columns.Add("Discp" & i & "_CIF", GetType(String))
                dt.Columns.Add("Discp" & i & "_CF", GetType(String))
            Next
            dt.Columns.Add("Averbamentos", GetType(String))
            dt.Columns.Add("Num_Processo", GetType(Int32))
            dt.Columns.Add("Alineas", GetType(String))
            dt.Columns.Add("LegendaNotas", GetType(String))
            dt.AcceptChanges()

            ' LinhaMatricula's TransitaAno and situation are part of the grouping, so one
            ' enrolment can yield several rows. DataSituacao takes the maximum and
            ' TurmaNaMatricula the minimum within each group. The repeated rows are skipped later
            ' through ALunosjaintroduzidos.
            Dim strSQL As String = DALENSINOBASICO.DB.Select(
                New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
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
                New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy)
            ).From(Matricula.Schema _
            ).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn _
            ).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn _
            ).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn _
            ).BuildSqlStatement()

            ' The class filter and the exclusion of line situation 9 are appended as a HAVING
            ' clause to the built GROUP BY statement. Both columns are grouped, so HAVING can
            ' reference them.
            strSQL &= " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
            strSQL &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"

            ' pkTurma is sent as the @pkTurma parameter rather than being concatenated into the
            ' SQL.
            Dim q = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSQL, SQL.Parameter("pkTurma", pkTurma))

            ' The distinct enrolment keys feed the bulk lookups below, so grades and situations
            ' are fetched once for the whole class instead of once per student.
            Dim lMatriculas As List(Of Integer) = q.Distinct("PK_Matricula")
            Dim lPkDisc = (From c In lDisciplinas Select c.PK_Disciplina).ToList
            Dim lProg = (From c In lDisciplinas Select c.FK_OfertaCurricular).ToList
            ' The student identity dictionary is later indexed directly by IDAluno, so an
            ' enrolment whose student is absent from it raises KeyNotFoundException.
            Dim dictIdentAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(q.Distinct("IDAluno"))
            'ObterSituacoesLinhaMatriculaPelasOfertas
            Dim dictSituacaoPeriodoOferta As Dictionary(Of String, List(Of String)) = mServiceEB.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lProg, 1)
            'obter situacões
            Dim dictSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(q.Distinct("IDSituacao"))


            ' obter notas e alineas das disciplinas a apresentar
            Dim tNotas As DataTable = mServiceES.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioAnual(lPkDisc, lMatriculas, pkTurma) 'Retorna notas aluno disciplina
            Dim hashAluno As New Dictionary(Of Integer, String)
            ' The Nome column is looked up with identAluno.Pk_IdentAluno in this map, which reuses
            ' the keys of dictIdentAlunos.
            hashAluno = dictIdentAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome)

            ' Holds the enrolments already written, so that only the first query row of a grouped
            ' enrolment becomes a table row.
            Dim ALunosjaintroduzidos As New List(Of Integer)


            'foreach aluno
            ' obter averbamentos
            ' obter designação(uso) de disciplina
            ' obter notas do periodo
            ' foreach disciplinas
            Dim lavmt = DALENSINOBASICO.DB.Select().From(AvaliacaoMatriculaTurma.Schema) _
                        .Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(lMatriculas) _
                        .And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                        .ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection).GetList
            ' The whole AvaliacaoMatricula collection is loaded and used only to look up the
            ' evaluation text by key.
            Dim laval = (New AvaliacaoMatriculaCollection).Load.GetList
            ' The query's row order decides which of an enrolment's duplicate rows is used,
            ' because the first one seen wins.
            For Each dra As DataRow In q.Rows
                Dim pk_matricula As Integer = dra.Try("PK_Matricula", 0)
                Dim situacao As Integer = dra.Try("IDSituacao", 0)
                If ALunosjaintroduzidos.Contains(pk_matricula) Then
                    ' cenario de dupla matricula, unica situação em que existe mais do que uma matricula no mesmo ano por mesmo aluno e turma
                    'se já tiver entrado na datatable com a prioridade certa, não deve entrar de novo independentemente da prioridade certa ser a 1 ou 2
                    Continue For
                Else
                    ALunosjaintroduzidos.Add(pk_matricula)
                End If

                Dim linha As New List(Of String)
                ' obter Identaluno
                Dim identAluno = dictIdentAlunos(dra.Try("IDAluno", 0))

                'nr ordem turma ou nr processo(em caso de parametro) ou nr ordem na processo da matricula(em caso de dupla matricula)
                Dim nrMatricula As String = dra.Try(Of String)("NumeroOrdem", "0")
                ' TurmaNaMatricula is the minimum class of the grouped rows. When it differs from
                ' the printed class, the number comes from this class's MatriculaSecundarioExtra
                ' numbering instead of NumeroOrdem.
                Dim pkTurmaMatricula As Integer = dra.Try("TurmaNaMatricula", 0)
                If pkTurma <> pkTurmaMatricula Then
                    Dim mse = DALENSINOBASICO.DB.Select().From(MatriculaSecundarioExtra.Schema) _
                                .Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pk_matricula) _
                                .And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                .ExecuteSingle(Of MatriculaSecundarioExtra)
                    ' Reset to "0" first so that an enrolment without an extra record for this
                    ' class still gets a value that converts to Int32.
                    nrMatricula = "0"
                    If mse IsNot Nothing Then
                        nrMatricula = mse.Numeracao.ToString
                    End If
                End If
                ' The process number overrides both the class order number and the extra
                ' numbering.
                If ordemProcesso = True Then
                    nrMatricula = identAluno.NumeroProcesso.ToString
                End If
                linha.Add(nrMatricula) 'Num_Matricula
                linha.Add(hashAluno(identAluno.Pk_IdentAluno)) 'Nome

                'obter averbamentos
                Dim averb As String = ""
                ' A non-evaluation flag loads the reason by IDNaoAval, with 0 used when it is
                ' null. A non-empty averb later forces every CF to "--" and replaces the situation
                ' text.
                If dra.Try(Of Boolean)("NaoAvaliacao", False) = True Then
                    Dim motivoNaoAval As New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(uService.TryGetValue(dra("IDNaoAval"), 0))
                    averb = motivoNaoAval.Motivo
                End If

                ' obter disciplinas destas matriculas, quando secundrio com codigo giafe
                For Each d As DTODisciplinasTurma In lDisciplinas
                    Dim uso As Integer = 0
                    ' The correspondence record is loaded by curricular matrix. uso stays 0 when
                    ' no record is found (key 0), and it then filters the grades by
                    ' Fk_TipoDisciplina.
                    Dim corMatricDiscipList As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, d.FK_MatrizCurricular)
                    If corMatricDiscipList IsNot Nothing AndAlso corMatricDiscipList.Pk_CorrespondenciaTipoDisciplina <> 0 Then
                        uso = corMatricDiscipList.Fk_TipoDisciplina
                    End If


                    Dim nota1P As Integer = 0 : Dim vl_notaFinalExame1P As String = "" : Dim vl_notaFinalRecurso1P As String = ""
                    Dim vl_notaFinal1P As String = "" : Dim vl_notaCumulativaDevida As String = "" : Dim vl_notaAcumulada As String = ""
                    Dim penultimaData As Date

                    ' For example, enrolment 120 with offer 34 gives the key "120#34".
                    Dim kavalOfertaCurricular = String.Concat(pk_matricula, "#", d.FK_OfertaCurricular)
                    If dictSituacaoPeriodoOferta.ContainsKey(kavalOfertaCurricular) Then
                        ' Element 0 is a string converted implicitly to Integer, so a non-numeric
                        ' code would throw. When the key is absent, nota1P stays 0.
                        nota1P = dictSituacaoPeriodoOferta(kavalOfertaCurricular)(0)
                        If IsDate(dictSituacaoPeriodoOferta(kavalOfertaCurricular)(1)) Then
                            penultimaData = CDate(dictSituacaoPeriodoOferta(kavalOfertaCurricular)(1))
                        End If
                    End If
                    ' Codes 5, 4, 2, 3, 9, 7, 10 and 11 put only their abbreviation in the CF
                    ' column and leave the period and CIF cells empty. Any other code, including
                    ' 0, falls through to the grade lookup.
                    If nota1P = 5 Then
                        vl_notaAcumulada = "NF"
                    ElseIf nota1P = 4 Then
                        vl_notaAcumulada = "EF"
                    ElseIf nota1P = 2 Then
                        vl_notaAcumulada = "AM"
                    ElseIf nota1P = 3 Then
                        vl_notaAcumulada = "TR"
                    ElseIf nota1P = 9 Then
                        vl_notaAcumulada = "AS"
                    ElseIf nota1P = 7 Then
                        vl_notaAcumulada = "MT"
                    ElseIf nota1P = 10 Then
                        vl_notaAcumulada = "AB"
                    ElseIf nota1P = 11 Then
                        vl_notaAcumulada = "F"
                    Else
                        'preencher notas dos periodos
                        Dim notasAluno = tNotas.Select("Fk_Matricula = " & pk_matricula &
                                                       " AND Fk_Disciplina = " & d.PK_Disciplina &
                                                       " AND Fk_GrupoOpcaoDisciplinar = " & d.FK_GrupoOpcaoDisciplinar &
                                                       " AND Fk_TipoDisciplina = " & uso)

                        For Each drn As DataRow In notasAluno
                            vl_notaFinalExame1P = drn.Try("ValorNota1P")
                            Dim fk_notaFinalExame1P = drn.Try("Fk_Alinea1P", 0)

                            vl_notaFinalRecurso1P = drn.Try("ValorNota2P")
                            Dim fk_notaFinalRecurso1P = drn.Try("Fk_Alinea2P", 0)

                            vl_notaFinal1P = drn.Try("ValorNota3P")
                            Dim fk_notaFinal1P = drn.Try("Fk_Alinea3P", 0)

                            'nota exame1P livre
                            If vl_notaFinalExame1P <> "" Then
                                Dim DescricaoNota1P As String = drn.Try(Of String)("DescricaoNota1P", "")
                                If Not IsNumeric(vl_notaFinalExame1P) Then
                                    If Not nrNota.Contains(vl_notaFinalExame1P) Then
                                        strNrNotas &= If(strNrNotas = "", "", "; ") & vl_notaFinalExame1P & " - " & DescricaoNota1P
                                    End If
                                    nrNota.Add(vl_notaFinalExame1P)
                                End If
                            ElseIf fk_notaFinalExame1P <> 0 Then
                                ' nota por alinea
                                vl_notaFinalExame1P = drn.Try(Of String)("ValorAlinea1P", "")
                                Dim DescricaoAlinea1P = drn.Try(Of String)("DescricaoAlinea1P", "")
                                If Not LegALineas.Contains(fk_notaFinalExame1P) Then
                                    LegALineas.Add(fk_notaFinalExame1P)
                                    strLegALineas &= If(Trim(strLegALineas) = "", "", "; ") & vl_notaFinalExame1P & " » " & DescricaoAlinea1P
                                End If
                            End If
                            'nota recurso1P livre
                            If vl_notaFinalRecurso1P <> "" Then
                                Dim DescricaoNota2P As String = drn.Try(Of String)("DescricaoNota2P", "")
                                If Not IsNumeric(vl_notaFinalRecurso1P) Then
                                    If Not nrNota.Contains(vl_notaFinalRecurso1P) Then
                                        strNrNotas &= If(strNrNotas = "", "", "; ") & vl_notaFinalRecurso1P & " - " & DescricaoNota2P
                                    End If

                                    nrNota.Add(vl_notaFinalRecurso1P)
                                End If
                            ElseIf fk_notaFinalRecurso1P <> 0 Then
                                ' nota por alinea
                                vl_notaFinalRecurso1P = drn.Try(Of String)("ValorAlinea2P", "")
                                Dim DescricaoAlinea2P = drn.Try(Of String)("DescricaoAlinea2P", "")
                                If Not LegALineas.Contains(fk_notaFinalRecurso1P) Then
                                    LegALineas.Add(fk_notaFinalRecurso1P)
                                    strLegALineas &= If(Trim(strLegALineas) = "", "", "; ") & vl_notaFinalRecurso1P & " » " & DescricaoAlinea2P
                                End If
                            End If

                            'nota 3P livre
                            If vl_notaFinal1P <> "" Then
                                Dim DescricaoNota3P As String = drn.Try(Of String)("DescricaoNota3P", "")
                                If Not IsNumeric(vl_notaFinal1P) Then
                                    If Not nrNota.Contains(vl_notaFinal1P) Then
                                        strNrNotas &= If(strNrNotas = "", "", "; ") & vl_notaFinal1P & " - " & DescricaoNota3P
                                    End If
                                    nrNota.Add(vl_notaFinal1P)
                                End If
                            ElseIf fk_notaFinal1P <> 0 Then
                                ' nota por alinea
                                vl_notaFinal1P = drn.Try(Of String)("ValorAlinea3P", "")
                                Dim DescricaoAlinea3P = drn.Try(Of String)("DescricaoAlinea3P", "")
                                If Not LegALineas.Contains(fk_notaFinal1P) Then
                                    LegALineas.Add(fk_notaFinal1P)
                                    strLegALineas &= If(Trim(strLegALineas) = "", "", "; ") & vl_notaFinal1P & " » " & DescricaoAlinea3P
                                End If
                            End If
                            ' CF and CIF come straight from the grade row and are only set here,
                            ' in the branch without a situation abbreviation.
                            vl_notaAcumulada = drn.Try("CF")
                            vl_notaCumulativaDevida = drn.Try("CIF")
                        Next
                    End If

                    'Disciplina1_1P
                    linha.Add(vl_notaFinalExame1P)
                    'Disciplina1_2P
                    linha.Add(vl_notaFinalRecurso1P)
                    'Disciplina1_3P
                    linha.Add(vl_notaFinal1P)
                    'Disciplina1_CIF
                    linha.Add(vl_notaCumulativaDevida)
                    'Disciplina1_CF
                    If averb <> "" Then vl_notaAcumulada = "--"
                    ' CF is always the last of the discipline's five values, matching the _CF
                    ' column.
                    linha.Add(vl_notaAcumulada)
                Next


                'DataSituacao
                Dim dataSituacao = uService.TryGetValue(dra("DataSituacao"), "")
                If dataSituacao <> "" Then
                    dataSituacao = Mid(dataSituacao, 1, 10)
                End If
                'TipoSituacao
                Dim tipoSituacao As String = ""
                Dim situacaoMatricula As Integer = dra("IDSituacao")
                ' Situations 1 and 8 show no text. Any other situation shows its abbreviation and
                ' date, which requires the id to exist in dictSituacao. A non-evaluation reason
                ' then replaces this text.
                If Not situacaoMatricula.IsIn(1, 8) Then tipoSituacao = dictSituacao(situacaoMatricula).Abreviatura & " - " & dataSituacao
                If averb <> "" Then tipoSituacao = averb

                'obter averbamentos
                ' por cada matricula, existe uma disciplina de averbamentos que mostra o estado da matricula e a sua data de efetivação
                ' a lista laval contem o estado da matricula pk_matricula #0
                Dim lavmtfmat_ = lavmt.Find(Function(x) x.Fk_Matricula = pk_matricula)
                Dim pk_av_foco As Integer = 0
                If lavmtfmat_ IsNot Nothing Then
                    pk_av_foco = lavmtfmat_.Fk_AvaliacaoMatricula
                End If
                ' For situations other than 4, 3, 2 and 7, a matching evaluation text replaces any
                ' earlier text, including the non-evaluation reason. When nothing matches, the
                ' earlier value is kept.
                If Not {4, 3, 2, 7}.Contains(situacao) Then
                    Dim laval_ = laval.Find(Function(x) x.Pk_AvaliacaoMatricula = pk_av_foco)
                    If laval_ IsNot Nothing Then
                        tipoSituacao = laval_.Avaliacao
                    End If
                End If
                ' The situation or annotation text fills the Averbamentos column.
                linha.Add(tipoSituacao)
                linha.Add(identAluno.NumeroProcesso.ToString) 'Num_Processo
                ' Both legend cells stay empty here because the legends are complete only after
                ' every enrolment has been processed.
                linha.Add("") 'Alineas
                linha.Add("") 'LegendaNotas
                dt.Rows.Add(linha.ToArray())
            Next
            dt.AcceptChanges()
            ' Every row receives the same class-wide legends, covering all alineas and free-text
            ' grades seen in any row.
            For Each tR As DataRow In dt.Rows
                tR.Item("Alineas") = strLegALineas
                tR.Item("LegendaNotas") = strNrNotas
                tR.AcceptChanges()
            Next
            Dim pornome = "Nome"
            ' For example, ordenarAlfa False with ordemProcesso True sorts by Num_Processo, and
            ' both False sorts by Num_Matricula.
            If Not ordenarAlfa Then
                pornome = If(ordemProcesso, "Num_Processo", "Num_Matricula")
            End If

            ' The returned table is the one produced by SortDT on the selected column, so callers
            ' get the order that helper applies.
            Return GLOBAL_.UtilService.SortDT(Of Integer)(dt, pornome, True)

        End Function

    End Class

End Namespace
