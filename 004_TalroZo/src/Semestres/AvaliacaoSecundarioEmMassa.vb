' Recalculates and stores secondary-school grades for whole classes. CalcularAnoLectivo picks the
' classes of a school year and runs CalcularTurma on each in turn. CalcularTurma builds two
' dictionaries keyed by enrolment id: the evaluation records from LoadDadosAvaliacoesTurma and the
' prior-qualification data from GetHabilitacoesParaCalculos. It feeds each matching pair to
' AvaliacaoSecundario.CalculaNotas, and only for scientific-humanistic courses.
' GuardaAvaliacoesTurma then writes the results back as period grades, final-grade rows and one
' class-evaluation row per enrolment.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DataStructRegular
Imports InovarDal.DTOs
Imports InovarDal.IdentOrmModel
Imports InovarDal.Model
Imports MilaLia.Auxilio
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports ServiceStack.Text
Imports ServiceStack

Namespace Semestres
    ''' <summary>
    ''' Classe de calculo de notas e pautas do secundário
    ''' </summary>
    Public Class AvaliacaoSecundarioEmMassa

        Public Sub CalcularAnoLectivo(anoLectivo As Integer, user As String, ip As String)
            ' Only classes of the given year whose Fk_Ano is 14, 15 or 16 are taken. They are
            ' recalculated one after another with no error handling, so an exception in one class
            ' ends the run for the classes after it.
            Dim Turmas = DALENSINOBASICO.DB.Select().From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano) _
                .In(14, 15, 16).ExecuteAsCollection(Of TurmaCollection)

            For Each turma In Turmas
                CalcularTurma(turma.Pk_Turma, user, ip)
            Next
        End Sub


        Public Sub CalcularTurma(idTurma As Integer, user As String, ip As String)
            ' A does the grade calculation and B supplies the qualitative grade table. Both are
            ' used only inside this call.
            Dim A As New AvaliacaoSecundario
            Dim B As New EnsinoSecundario.CurriculosService
            ' Both dictionaries are keyed by enrolment id (Pk_Matricula). The second covers every
            ' enrolment of the class, while the first covers only enrolments in situation 1 or 8.
            Dim dDadosAvaliacoes = LoadDadosAvaliacoesTurma(idTurma)
            Dim dhabilitacoes = GetHabilitacoesParaCalculos(idTurma)

            ' This list is passed through to GuardaAvaliacoesTurma, where VerificaNotaPositiva
            ' uses it to decide whether each period grade counts as positive.
            Dim notasQualitativas = B.DaListaNotasAvaliacaoQualitativa(1, 5).GetList()

            Dim dResultados As New Dictionary(Of Integer, AvaliacaoSecundario.ResultadoDosCalculos)

            ' The year being evaluated is resolved once per class and shared by every enrolment's
            ' calculation.
            Dim anoAvaliar As Integer = AvaliacaoSecundario.GetAnoAvaliar(idTurma)

            Dim aCursosQuePretendo As Integer() = {
                488, 489, 490, 491, 492, 493, 494, 495, 496, 497, 498, 499, 500, 501, 502, 503, 504, 505, 506, 507, 508, 509, 510, 623, 624, 629,
                659
            }

            ' The course code is read once from the class's curricular offer. Every enrolment in
            ' the loop below is therefore classified by this same code, and all of them take the
            ' same branch.
            Dim codigoCursoTurma = DataTables.FirstCell(Of Integer)(DALENSINOBASICO.DB.Select(Curso.Columns.Codigo_Interno).From(OfertaCurricular.Schema) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0), 0)
            ' Only a scientific-humanistic course produces results. For artistic, common-artistic
            ' and any other course nothing is added, dResultados stays empty, and the save step
            ' writes nothing.
            For Each kv In dDadosAvaliacoes
                If EnsinoSecundario.CodigosCursoSecundario.IsArtistico(codigoCursoTurma) Then
                    Continue For
                ElseIf EnsinoSecundario.CodigosCursoSecundario.IsCientificoHumanistico(codigoCursoTurma) Then
                    ' dhabilitacoes(kv.Key) cannot miss. Both queries join the same enrolment,
                    ' line, offer and class chain, and the first one only adds filters, so its
                    ' keys are a subset of the second's.
                    dResultados(kv.Key) = A.CalculaNotas(kv.Key, anoAvaliar, kv.Value, dhabilitacoes(kv.Key))
                ElseIf EnsinoSecundario.CodigosCursoSecundario.IsArtisticoComum(codigoCursoTurma) Then
                    Continue For
                Else
                    If codigoCursoTurma.IsIn(aCursosQuePretendo) Then
                    End If
                End If
            Next
            ' Saving happens only after every enrolment has been calculated. A calculation failure
            ' therefore leaves nothing written for the class.
            GuardaAvaliacoesTurma(dResultados, notasQualitativas, idTurma, user, ip)
        End Sub

        ''' <summary>
        ''' Builds, for each enrolment, the list of evaluation records. Prior-qualification grades
        ''' come first, then one record per enrolment line of the class, each filled with a moment
        ''' per evaluation period.
        ''' </summary>
        Public Function LoadDadosAvaliacoesTurma(idTurma As Integer) As Dictionary(Of Integer, List(Of RegistoDeAvaliacao))
            ' The per-class semester configuration defines the evaluation periods. Intercalary
            ' periods are dropped and the rest are ordered by start date, which fixes the order of
            ' the moments added to each record.
            Dim dados = DadosExtraTurmaFactory.GetService(AppItem.BasicoSecundario).[Get](Of ConfigTurmaAvaliacaoSemestres)(idTurma)
            Dim periodos = dados.Periodos.Where(Function(x) Not x.Intercalar).OrderBy(Function(x) x.Inicio)

            ' The query below returns one row per enrolment line of the class, limited to
            ' enrolments in situation 1 or 8 and in curricular-matrix order. The left joins keep
            ' lines that have no grade rows yet, and those rows come back with empty grade
            ' columns.
            Dim dAvaliacoes As New Dictionary(Of Integer, List(Of RegistoDeAvaliacao))
            'Datasource para as pautas de avaliação
            Dim ds = DALENSINOBASICO.DB.Select(
                Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, _
                    MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                    CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, _
                Disciplina.Columns.NomeExtenso, _
                    LinhaMatriculaNota.Columns.Nota1P, LinhaMatriculaNota.Columns.Nota2P, LinhaMatriculaNota.Columns.Nota3P, _
                    LinhaMatriculaNota.Columns.Nota1PDescricao, LinhaMatriculaNota.Columns.Nota2PDescricao, LinhaMatriculaNota.Columns.Nota3PDescricao, _
                    LinhaMatriculaNota.Columns.Fk_Alinea1Periodo, LinhaMatriculaNota.Columns.Fk_Alinea2Periodo, LinhaMatriculaNota.Columns.Fk_Alinea3Periodo, _
                    LinhaMatriculaNotasSecundario.Columns.Nota_Cif, LinhaMatriculaNotasSecundario.Columns.NotaCF, LinhaMatriculaNotasSecundario.Columns.Nota_Cfd, LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2,
                    LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo,
                    LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao, LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatricula.Columns.Fk_SituacaoMatricula,
                    LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota).From(Matricula.Schema) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                .LeftOuterJoin(LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 8) _
                .OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet.Tables(0)

            'Ciclo das pautas de avaliação
            ds.UnNullify("", False)
            ' Each distinct student is processed once. All of that student's rows are fetched
            ' again further down.
            Dim alunos = DataTables.Distinct(ds, Matricula.Columns.Fk_Aluno)
            Dim idAluno As Integer
            Dim idMatricula As Integer
            For Each idAluno In alunos
                ' idMatricula is reset so a value from the previous student cannot be reused as
                ' this student's key.
                idMatricula = 0
                Select Case idAluno
                    ' Rows without a student id are skipped and produce no dictionary entry.
                    Case 0
                        Continue For
                    Case Else
                        Dim disciplinas As New List(Of RegistoDeAvaliacao)
                        ' Only the first active prior-qualification record is used. If there is
                        ' none, the student's list is built entirely from the class rows below.
                        Dim habilitacoesDoAluno = DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema) _
                            .Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                            .ExecuteAsCollection(Of HabilitacoesSecundarioCollection).FirstOrDefault()
                        If habilitacoesDoAluno IsNot Nothing Then
                            Dim notasDoAluno = New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habilitacoesDoAluno.Pk_HabilitacoesSecundario).Load().GetList()
                            ' The Exame11Ano flag on the student's discipline-185 grade acts as a
                            ' switch for every other grade of that student.
                            Dim e11NotaNegativa As Boolean = False
                            Dim qExame11 = notasDoAluno.Find(Function(x) x.Fk_Disciplina = 185)
                            If qExame11 IsNot Nothing Then
                                e11NotaNegativa = qExame11.Exame11Ano
                            End If

                            ' Each prior grade becomes a record whose exam flag starts true for
                            ' discipline 168, type 3 or type 4, and for discipline 185 follows its
                            ' own Exame11Ano.
                            For Each nota In notasDoAluno
                                Dim componente As String = AvaliacaoSecundario.DaComponenteDisciplina(nota.Fk_TipoDisciplina)
                                Dim grupo As String = AvaliacaoSecundario.DaGrupo(nota.Fk_TipoDisciplina)
                                Dim disciplinaSujeitaExame As Boolean = False
                                If nota.Fk_Disciplina = 168 Or nota.Fk_TipoDisciplina = 3 Then
                                    disciplinaSujeitaExame = True
                                End If
                                If nota.Fk_Disciplina = 185 Then
                                    disciplinaSujeitaExame = nota.Exame11Ano
                                End If

                                'Atividades artisticas olhar para cima.
                                If nota.Fk_TipoDisciplina = 4 Then
                                    disciplinaSujeitaExame = True
                                End If

                                ' When the discipline-185 switch is on, it overrides the rules
                                ' above. For example, a type 3 grade with Exame11Ano False ends up
                                ' not subject to exam.
                                If e11NotaNegativa Then
                                    disciplinaSujeitaExame = nota.Exame11Ano
                                End If

                                ' These records come from prior qualifications and go through a
                                ' different constructor from the class-row records. The class rows
                                ' below may later match and update them.
                                Dim reg As New RegistoDeAvaliacao(componente, nota.NomeDisciplina, grupo, nota.Nota10Ano, nota.Nota11Ano, nota.Nota12Ano, nota.Cif, nota.NotaExame, nota.NotaFinal, habilitacoesDoAluno.Pk_HabilitacoesSecundario, nota.Fk_Disciplina, nota.Fk_GrupoOpcaoDisciplinar, nota.Fk_TipoDisciplina, disciplinaSujeitaExame, nota.Pk_HabilitacoesSecundarioNotas)
                                disciplinas.Add(reg)
                            Next
                        End If

                        ' Both plain evaluations and item (alínea) evaluations are fetched for the
                        ' student in this class. The request is limited to the ids of the
                        ' non-intercalary periods.
                        Dim tiposAvaliacao = {TiposDeAvaliacaoAPI.Avaliacao.ToString, TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString}
                        Dim apia = New MilaLia.Avaliacoes.V3.API(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic("", "", 255), AppItem.BasicoSecundario)
                        Dim avaliacoes = apia.ListarAvaliacoesDoAlunoTurmaMomentosAtividades(idTurma, idAluno, (From periodo In periodos Select CStr(periodo.Id)), tiposAvaliacao).ToList()

                        ' The DataTable filter expression selects this student's rows out of the
                        ' class result.
                        Dim qAvalsDoAluno = ds.Select(Matricula.Columns.Fk_Aluno & " = " & idAluno)
                        For Each rowAvalDoAluno In qAvalsDoAluno
                            ' idMatricula is overwritten on every row, so the list is stored under
                            ' the enrolment of the last row read for the student.
                            idMatricula = rowAvalDoAluno.Try(Matricula.Columns.Pk_Matricula, 0)
                            Dim idDisciplina = rowAvalDoAluno.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
                            Dim idGrupo = rowAvalDoAluno.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                            Dim idTipoDisciplina = rowAvalDoAluno.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                            Dim disciplinaDoGrupo = rowAvalDoAluno.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
                            Dim notaPeriodo1 = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNota.Columns.Nota1P, "")
                            Dim notaPeriodo2 = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNota.Columns.Nota2P, "")
                            Dim notaPeriodo3 = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNota.Columns.Nota3P, "")
                            Dim descPeriodo1 = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNota.Columns.Nota1PDescricao, "")
                            Dim descPeriodo2 = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNota.Columns.Nota2PDescricao, "")
                            Dim descPeriodo3 = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNota.Columns.Nota3PDescricao, "")
                            Dim idAvaliacaoPeriodo1 = rowAvalDoAluno.Try(LinhaMatriculaNota.Columns.Fk_Alinea1Periodo, 0)
                            Dim idAvaliacaoPeriodo2 = rowAvalDoAluno.Try(LinhaMatriculaNota.Columns.Fk_Alinea2Periodo, 0)
                            Dim idAvaliacaoPeriodo3 = rowAvalDoAluno.Try(LinhaMatriculaNota.Columns.Fk_Alinea3Periodo, 0)

                            ' Try returns the given default (0 or "") when a column cannot be
                            ' read. Lines without grade rows therefore get zero exam grades and
                            ' empty period grades.
                            Dim cif = rowAvalDoAluno.Try(LinhaMatriculaNotasSecundario.Columns.Nota_Cif, 0)
                            Dim notaCF = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNotasSecundario.Columns.NotaCF, "")
                            Dim notaFinal = rowAvalDoAluno.Try(Of String)(LinhaMatriculaNotasSecundario.Columns.Nota_Cfd, "")
                            Dim ExameInterna1 = rowAvalDoAluno.Try(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, 0)
                            Dim ExameInterna2 = rowAvalDoAluno.Try(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, 0)
                            Dim ExameExterno1 = rowAvalDoAluno.Try(LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, 0)
                            Dim ExameExterno2 = rowAvalDoAluno.Try(LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, 0)

                            Dim averbamento = rowAvalDoAluno.Try(LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao, 0)
                            Dim idLinhaMatricula = rowAvalDoAluno.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
                            Dim idLinhaMatriculaNota = rowAvalDoAluno.Try(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)
                            Dim idSituacao = rowAvalDoAluno.Try(LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
                            ' The first attempt is an exact match on discipline, group and type,
                            ' against prior grades or against records added from earlier rows.
                            Dim registo = disciplinas.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo And x.IDTipo = idTipoDisciplina)
                            If registo Is Nothing And idGrupo = 0 Then
                                ' For group 0 the type may differ, but only between two non-zero
                                ' types. Row type 2 can match a record of type 5, while row type 2
                                ' cannot match a record of type 0, nor can row type 0 match a
                                ' record of type 5.
                                registo = disciplinas.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo)
                                If registo IsNot Nothing Then
                                    If idTipoDisciplina <> 0 AndAlso registo IsNot Nothing AndAlso registo.IDTipo = 0 Then registo = Nothing
                                    If idTipoDisciplina = 0 AndAlso registo IsNot Nothing AndAlso registo.IDTipo <> 0 Then registo = Nothing
                                End If
                            End If
                            ' Within a non-zero group, types 5 and 6 are treated as
                            ' interchangeable. A type 5 row can therefore reuse a type 6 record of
                            ' the same discipline and group.
                            If registo Is Nothing And idGrupo <> 0 And (idTipoDisciplina = 5 Or idTipoDisciplina = 6) Then
                                registo = disciplinas.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo And (x.IDTipo = 5 Or x.IDTipo = 6))
                            End If

                            ' With no match, a new record is built from the class row, taking its
                            ' exam grades, CIF, final grade, averbamento and line ids.
                            If registo Is Nothing Then
                                Dim componente As String = AvaliacaoSecundario.DaComponenteDisciplina(idTipoDisciplina)
                                Dim grupo As String = AvaliacaoSecundario.DaGrupo(idTipoDisciplina)
                                Dim notaExame = AvaliacaoSecundario.DaNotaExame(ExameInterna1, ExameInterna2, ExameExterno1, ExameExterno2)
                                Dim notaExameInterna = AvaliacaoSecundario.DaNotaExameInterna(ExameInterna1, ExameInterna2)
                                Dim notaExameExterna = AvaliacaoSecundario.DaNotaExameExterna(ExameExterno1, ExameExterno2)
                                Dim notaFinalH = notaFinal
                                Dim idTipoFinal = idGrupo
                                ' Groups 25, 26 and 43 get a suffix on the displayed discipline
                                ' name. All other groups keep the plain name.
                                Select Case idGrupo
                                    Case 25
                                        disciplinaDoGrupo += " (LI)"
                                    Case 26
                                        disciplinaDoGrupo += " (LII)"
                                    Case 43
                                        disciplinaDoGrupo += " (LIII)"
                                End Select
                                ' Class-row records are flagged for exam only by discipline 168 or
                                ' types 3 and 4. The discipline-185 rules apply only to prior
                                ' grades.
                                Dim disciplinaSujeitaExame As Boolean = False
                                If idDisciplina = 168 Or idTipoDisciplina = 3 Then
                                    disciplinaSujeitaExame = True
                                End If
                                If idTipoDisciplina = 4 Then
                                    disciplinaSujeitaExame = True
                                End If
                                ' Each API evaluation carries its discipline as JSON. It is
                                ' deserialized here to match on discipline, group and type, and
                                ' this happens once for every row.
                                Dim avaliacoesDestaDisciplina = avaliacoes.FindAll(Function(x) x.Disciplina.FromJson(Of DTODisciplina)().IsEqual(idDisciplina, idGrupo, idTipoDisciplina))
                                Dim avaliacoesDestaDisciplinaMomento = avaliacoesDestaDisciplina.FindAll(Function(x) x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString)
                                Dim alineasDestaDisciplina = avaliacoesDestaDisciplina.FindAll(Function(x) x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString)
                                registo = New RegistoDeAvaliacao(componente, disciplinaDoGrupo, grupo, cif, notaExame, notaFinalH, averbamento, 0, idDisciplina, idTipoFinal, idTipoDisciplina, idLinhaMatricula, idLinhaMatriculaNota, idSituacao, notaExameInterna, notaExameExterna, disciplinaSujeitaExame, False)

                                ' One moment is added per period, in period order, whether or not
                                ' any grade exists for it.
                                For Each periodo In periodos
                                    Dim momentoAlvo = periodo.Id.ToString()

                                    Dim momento = New RegistoDeAvaliacao.MomentoAvaliacao
                                    momento.momento = periodo

                                    Dim avaliacaoDoMomento = avaliacoesDestaDisciplinaMomento.FirstOrDefault(Function(x) x.Momento = momentoAlvo)
                                    Dim alineaDestaDisciplina = alineasDestaDisciplina.FirstOrDefault(Function(x) x.Momento = momentoAlvo)
                                    If avaliacaoDoMomento IsNot Nothing Then
                                        momento.nota = avaliacaoDoMomento.NotaValor
                                        momento.descricao = avaliacaoDoMomento.NotaDescricao
                                    End If
                                    ' The item id is taken only when the item evaluation's value
                                    ' is numeric. Otherwise idAlinea keeps its default.
                                    If alineaDestaDisciplina IsNot Nothing AndAlso IsNumeric(alineaDestaDisciplina.NotaValor) Then
                                        momento.idAlinea = alineaDestaDisciplina.NotaValor
                                    End If
                                    ' A period mapped to a classic term falls back to that term's
                                    ' column when the API has no value. For example,
                                    ' PeriodoClassico 2 with an empty API value takes Nota2P and
                                    ' Nota2PDescricao. A period with PeriodoClassico 0 has no such
                                    ' fallback.
                                    If periodo.PeriodoClassico <> 0 AndAlso (avaliacaoDoMomento Is Nothing OrElse String.IsNullOrEmpty(avaliacaoDoMomento.NotaValor)) Then
                                        If periodo.PeriodoClassico = 1 Then
                                            momento.nota = notaPeriodo1
                                            momento.descricao = descPeriodo1
                                        End If
                                        If periodo.PeriodoClassico = 2 Then
                                            momento.nota = notaPeriodo2
                                            momento.descricao = descPeriodo2
                                        End If
                                        If periodo.PeriodoClassico = 3 Then
                                            momento.nota = notaPeriodo3
                                            momento.descricao = descPeriodo3
                                        End If
                                    End If


                                    registo.Avaliacoes.Add(momento)
                                Next

                                ' Lines in a situation other than 1 or 8 lose their line id.
                                ' GuardaAvaliacoesTurma skips records with a zero line id, so they
                                ' are not saved.
                                If Not idSituacao.IsIn(1, 8) Then
                                    registo.IDLinhaMatricula = 0
                                End If
                                ' Adding the record now lets later rows of the same discipline
                                ' match it instead of creating another one.
                                disciplinas.Add(registo)
                            Else
                                ' A matched record receives the same period moments, appended to
                                ' any it already holds. Its exam, CIF and final data are then
                                ' replaced with the values from the class row.
                                Dim notaExame = AvaliacaoSecundario.DaNotaExame(ExameInterna1, ExameInterna2, ExameExterno1, ExameExterno2)
                                Dim notaExameInterna = AvaliacaoSecundario.DaNotaExameInterna(ExameInterna1, ExameInterna2)
                                Dim notaExameExterna = AvaliacaoSecundario.DaNotaExameExterna(ExameExterno1, ExameExterno2)
                                Dim notaFinalH = notaFinal
                                Dim disciplinaSujeitaExame As Boolean = False
                                If idDisciplina = 168 Or idTipoDisciplina = 3 Then
                                    disciplinaSujeitaExame = True
                                End If
                                If idTipoDisciplina = 4 Then
                                    disciplinaSujeitaExame = True
                                End If
                                Dim avaliacoesDestaDisciplina = avaliacoes.FindAll(Function(x) x.Disciplina.FromJson(Of DTODisciplina)().IsEqual(idDisciplina, idGrupo, idTipoDisciplina))
                                Dim avaliacoesDestaDisciplinaMomento = avaliacoesDestaDisciplina.FindAll(Function(x) x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString)
                                Dim alineasDestaDisciplina = avaliacoesDestaDisciplina.FindAll(Function(x) x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString)
                                For Each periodo In periodos
                                    Dim momentoAlvo = periodo.Id.ToString()

                                    Dim momento = New RegistoDeAvaliacao.MomentoAvaliacao
                                    momento.momento = periodo


                                    Dim avaliacaoDoMomento = avaliacoesDestaDisciplinaMomento.FirstOrDefault(Function(x) x.Momento = momentoAlvo)
                                    Dim alineaDestaDisciplina = alineasDestaDisciplina.FirstOrDefault(Function(x) x.Momento = momentoAlvo)
                                    If avaliacaoDoMomento IsNot Nothing Then
                                        momento.nota = avaliacaoDoMomento.NotaValor
                                        momento.descricao = avaliacaoDoMomento.NotaDescricao
                                    End If
                                    If alineaDestaDisciplina IsNot Nothing AndAlso IsNumeric(alineaDestaDisciplina.NotaValor) Then
                                        momento.idAlinea = alineaDestaDisciplina.NotaValor
                                    End If
                                    If periodo.PeriodoClassico <> 0 AndAlso (avaliacaoDoMomento Is Nothing OrElse String.IsNullOrEmpty(avaliacaoDoMomento.NotaValor)) Then
                                        If periodo.PeriodoClassico = 1 Then
                                            momento.nota = notaPeriodo1
                                            momento.descricao = descPeriodo1
                                        End If
                                        If periodo.PeriodoClassico = 2 Then
                                            momento.nota = notaPeriodo2
                                            momento.descricao = descPeriodo2
                                        End If
                                        If periodo.PeriodoClassico = 3 Then
                                            momento.nota = notaPeriodo3
                                            momento.descricao = descPeriodo3
                                        End If
                                    End If

                                    registo.Avaliacoes.Add(momento)
                                Next

                                registo.CIF = cif
                                registo.Exame = notaExame
                                registo.Final = notaFinalH
                                ' On this path the line id is set without the situation check
                                ' applied to new records.
                                registo.IDLinhaMatricula = idLinhaMatricula
                                registo.IDLinhaMatriculaNota = idLinhaMatriculaNota
                                registo.Averbamento = averbamento
                                registo.IDSituacao = idSituacao
                                registo.NotaExameInterna = notaExameInterna
                                registo.NotaExameExterna = notaExameExterna
                                registo.DisciplinaSujeitaExame = disciplinaSujeitaExame
                            End If
                        Next
                        ' A student whose lists end up empty still gets an entry, under the last
                        ' enrolment read.
                        dAvaliacoes(idMatricula) = disciplinas
                End Select
            Next
            Return dAvaliacoes
        End Function


        ''' <summary>
        ''' Maps every enrolment of the class to its active prior-qualification record and that
        ''' record's grades. CalculaNotas receives them alongside the evaluation records.
        ''' </summary>
        Public Function GetHabilitacoesParaCalculos(idTurma As Integer) As Dictionary(Of Integer, AvaliacaoSecundario.Habilitacoes)
            'Graças a Deus isto resolve os alunos que mudam de turma.
            Dim dHabilitacoests As New Dictionary(Of Integer, AvaliacaoSecundario.Habilitacoes)
            ' There is no situation filter here, and the joins yield one row per enrolment line.
            ' The same enrolment can appear several times, and each repeat overwrites its
            ' dictionary entry with identical data.
            Dim allMatriculasDaTurma = DALENSINOBASICO.DB.Select.From(Matricula.Schema) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteAsCollection(Of MatriculaCollection)
            Dim habilitacoesDoAluno As HabilitacoesSecundario

            For Each alunoNaTurma In allMatriculasDaTurma
                habilitacoesDoAluno = DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema) _
                    .Where(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                    .And(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(alunoNaTurma.Fk_Aluno) _
                    .ExecuteAsCollection(Of HabilitacoesSecundarioCollection).FirstOrDefault()

                Dim notasDoAluno As New List(Of HabilitacoesSecundarioNota)
                ' If a student has no active record, the entry is still created, with Nothing and
                ' an empty grade list.
                If habilitacoesDoAluno IsNot Nothing Then
                    notasDoAluno = New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habilitacoesDoAluno.Pk_HabilitacoesSecundario).Load().GetList()
                End If

                dHabilitacoests(alunoNaTurma.Pk_Matricula) = New AvaliacaoSecundario.Habilitacoes(habilitacoesDoAluno, notasDoAluno)
            Next
            Return dHabilitacoests
        End Function

        ''' <summary>
        ''' Persists the calculated results. It writes period columns per moment, the secondary
        ''' final-grade row on the third period, and the class-level evaluation of each enrolment.
        ''' user, ip and the numeric argument are passed to BuildBySubSonic for each save.
        ''' </summary>
        Public Sub GuardaAvaliacoesTurma(dAvaliacoes As Dictionary(Of Integer, AvaliacaoSecundario.ResultadoDosCalculos),
                                         notasQualitativas As List(Of TabelaAvaliacaoQuantitativaQualitativa),
                                         idTurma As Integer, user As String, ip As String)
            Dim turma As New Turma(idTurma)
            Dim apia = New MilaLia.Avaliacoes.V3.API(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), AppItem.BasicoSecundario)
            Dim lmnC As New LinhaMatriculaNotaCollection
            Dim lmnsC As New LinhaMatriculaNotasSecundarioCollection
            For Each kv In dAvaliacoes
                Dim MAT = New Matricula(kv.Key)
                For Each disciplina In kv.Value.disciplinas
                    ' Records without an enrolment line id have nowhere to be written and are
                    ' skipped entirely.
                    If disciplina.IDLinhaMatricula = 0 Then Continue For

                    For Each avaliacao In disciplina.Avaliacoes
                        ' A blank grade clears its description, so an empty period is stored as
                        ' empty in both columns.
                        If String.IsNullOrWhiteSpace(avaliacao.nota) Then
                            'Limpa valores do momento
                            avaliacao.descricao = ""
                        End If

                        If disciplina.IDLinhaMatricula = 0 Then Continue For

                        ' The grade row is loaded again by enrolment line for every moment.
                        ' Columns saved for an earlier period are therefore present when the next
                        ' period's columns are written.
                        Dim lmn As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, disciplina.IDLinhaMatricula)
                        ' Setting the foreign key makes a newly created row, when none existed,
                        ' belong to this enrolment line.
                        lmn.Fk_LinhaMatricula = disciplina.IDLinhaMatricula

                        ' Only moments mapped to classic terms 1 to 3 are written. A moment with
                        ' PeriodoClassico 0 writes no grade columns.
                        If avaliacao.momento.PeriodoClassico = 1 Then
                            lmn.Nota1P = avaliacao.nota.Trim()
                            lmn.Nota1PDescricao = avaliacao.descricao.Trim()
                            ' The positive flag is derived from the trimmed grade against the
                            ' qualitative table loaded in CalcularTurma.
                            lmn.Nota1PPositiva = AvaliacaoSecundario.VerificaNotaPositiva(notasQualitativas, avaliacao.nota.Trim())
                            If lmn.Fk_Alinea1Periodo <> avaliacao.idAlinea Then lmn.Fk_Alinea1Periodo = avaliacao.idAlinea
                            lmn.Save(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
                        End If

                        If avaliacao.momento.PeriodoClassico = 2 Then
                            lmn.Nota2P = avaliacao.nota.Trim()
                            lmn.Nota2PDescricao = avaliacao.descricao.Trim()
                            lmn.Nota2PPositiva = AvaliacaoSecundario.VerificaNotaPositiva(notasQualitativas, avaliacao.nota.Trim())
                            If lmn.Fk_Alinea2Periodo <> avaliacao.idAlinea Then lmn.Fk_Alinea2Periodo = avaliacao.idAlinea
                            lmn.Save(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
                        End If

                        If avaliacao.momento.PeriodoClassico = 3 Then
                            lmn.Nota3P = avaliacao.nota.Trim()
                            lmn.Nota3PDescricao = avaliacao.descricao.Trim()
                            lmn.Nota3PPositiva = AvaliacaoSecundario.VerificaNotaPositiva(notasQualitativas, avaliacao.nota.Trim())
                            If lmn.Fk_Alinea3Periodo <> avaliacao.idAlinea Then lmn.Fk_Alinea3Periodo = avaliacao.idAlinea
                            lmn.Save(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))

                            'Calculos da persistência das notas.
                            Dim lmns As New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, lmn.Pk_LinhaMatriculaNota)
                            ' The final-grade row is written only while processing term 3. It is
                            ' keyed by the grade row's primary key, which is read after the save
                            ' above.
                            lmns.Fk_LinhaMatriculaNotas = lmn.Pk_LinhaMatriculaNota

                            lmns.Nota_Cif = disciplina.CIF
                            ' Averbamento 1 stores the term-3 grade as NotaCF, and 2 stores an
                            ' empty NotaCF. Both leave Nota_Cfd empty.
                            If disciplina.Averbamento.IsIn(2, 1) Then
                                If disciplina.Averbamento = 1 Then
                                    lmns.NotaCF = avaliacao.nota
                                Else
                                    lmns.NotaCF = ""
                                End If
                                lmns.Nota_Cfd = ""
                            Else
                                lmns.NotaCF = ""
                                ' Otherwise NotaCF holds Final when there is a non-zero internal
                                ' exam and CIF is numeric. Without an internal exam it holds CIF,
                                ' but only when averbamento is 3.
                                If disciplina.NotaExameInterna <> 0 Then
                                    If IsNumeric(disciplina.CIF) AndAlso IsNumeric(disciplina.NotaExameInterna) Then
                                        lmns.NotaCF = disciplina.Final
                                    End If
                                Else
                                    If IsNumeric(disciplina.CIF) AndAlso disciplina.Averbamento = 3 Then
                                        lmns.NotaCF = disciplina.CIF
                                    End If
                                End If

                                ' Nota_Cfd keeps Final only when it is numeric and above 9. A
                                ' Final of "12" is stored, while "9" or "8" becomes empty.
                                If IsNumeric(disciplina.Final) AndAlso CDbl(disciplina.Final) > 9 Then
                                    lmns.Nota_Cfd = disciplina.Final
                                Else
                                    lmns.Nota_Cfd = ""
                                End If
                            End If

                            ' The averbamento is always copied, including 0 when the row had none.
                            lmns.Fk_Avaliacao = disciplina.Averbamento


                            lmns.Save(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
                        End If

                        ' There is one AvaliacaoMatriculaTurma row per enrolment and class. This
                        ' block runs once per moment of each discipline, so the first pass creates
                        ' the row, later passes re-read it, and each pass saves the
                        ' enrolment-level averbamento again.
                        Dim avTurma = (From q In DALENSINOBASICO.DB.Select().From(AvaliacaoMatriculaTurma.Schema) _
                                        .Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(kv.Key) _
                                        .And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                        .ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)).FirstOrDefault
                        If avTurma Is Nothing Then
                            avTurma = New AvaliacaoMatriculaTurma
                            avTurma.Fk_Matricula = kv.Key
                            avTurma.Fk_Turma = idTurma
                            avTurma.Fk_AvaliacaoMatricula = kv.Value.averbamento
                            avTurma.Save(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
                        Else
                            avTurma.Fk_AvaliacaoMatricula = kv.Value.averbamento
                            avTurma.Save(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
                        End If
                    Next

                Next


            Next
        End Sub
    End Class
End Namespace
