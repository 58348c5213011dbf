' Builds, for one class and discipline, the per-student rows used to enter interim marks. A single
' grouped SQL query over enrolment lines supplies the marks, enrolment data and keys, and helper
' services fill in the rest. Lookups for enrolment situations, student identities and assessment
' items are loaded once from the distinct values in the result, so the row loop reads them from
' memory. Inside the loop, each row also triggers three absence lookups (one per period) and an
' exam score lookup. When the enrolment belongs to a different class, it also queries that class's
' order number. The returned DTOs keep the query's curricular order.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs

Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.DateTimes
Imports SubSonic
Imports MilaLia.Utilizadores

Namespace EnsinoBasico

    Partial Public Class MatriculaService

        ''' <summary>
        ''' Returns one DTO per grouped result row. Each DTO carries the three periods' interim
        ''' marks, assessment items and absences, plus the external exam result and the enrolment
        ''' situation; it returns an empty list when no row matches.
        ''' </summary>
        Public Function DaListaAlunosTurmaDisciplinaParaNotasIntercalares(ByVal pkTurma As Integer, ByVal pkDisciplina As Integer, ByVal pksOfertaTurno As IEnumerable(Of Integer), ByVal pkGrupoOpcaoDisciplinar As Integer, datasLectivas As List(Of DateTime)) As List(Of DTOAlunosNotasFaltasDisciplina)

            ' Keeps only positive shift-offer keys. For example, {0, 5, -1} becomes {5}. If
            ' nothing is left, the shift filter further down is left out and every shift of the
            ' offer is included. Because Where is lazy, the filter runs again each time the
            ' sequence is read.
            pksOfertaTurno = pksOfertaTurno.Where(Function(x) x > 0)


            Dim res As New List(Of DTOAlunosNotasFaltasDisciplina)


            ' Every selected column is wrapped in Group, so the statement groups by all of them
            ' and result rows that match in every column collapse into one. The inner joins lead
            ' from the enrolment line through its shift offer, curricular offer and matrix to the
            ' course, discipline, enrolment and class. The left joins keep lines with no interim
            ' mark record, and those lines come back with null mark columns.
            Dim strSqlInicio As String = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.Group("Pk_LinhaMatricula"),
                                                    LinhaMatricula.TransitaAnoColumn.Group("TransitaAno"),
                                                    LinhaMatricula.Fk_MatriculaColumn.Group("Fk_Matricula"),
                                                    LinhaMatricula.Fk_OfertaTurnoColumn.Group(""),
                                                    MatrizCurricular.Fk_DisciplinaColumn.Group("Fk_Disciplina"),
                                                    MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                                                    MatrizCurricular.OrdemColumn.Group(""),
                                                    Disciplina.NomeExtensoColumn.Group("NomeExtenso"),
                                                    OfertaTurno.NumeroColumn.Group("Numero"),
                                                    Matricula.Fk_SituacaoDaMatriculaColumn.Group("Fk_SituacaoDaMatricula"),
                                                    Matricula.Fk_TurmaColumn.Group("Fk_Turma"),
                                                    LinhaMatricula.Fk_SituacaoMatriculaColumn.Group(""),
                                                    Matricula.Pk_MatriculaColumn.Group("Pk_Matricula"),
                                                    Matricula.Fk_AlunoColumn.Group("Fk_Aluno"),
                                                    Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdem"),
                                                    Matricula.DataMatriculaColumn.Group("DataMatricula"),
                                                    Matricula.DataSituacaoDaMatriculaColumn.Group("DataSituacao"),
                                                    Matricula.AlunoPIEFColumn.Group("PIEF"),
                                                    Matricula.AlunoComNEEColumn.Group("NEE"),
                                                    LinhaMatriculaNotasIntercalare.Fk_Alinea1PeriodoColumn.Group("Fk_Alinea1Periodo"),
                                                    LinhaMatriculaNotasIntercalare.Fk_Alinea2PeriodoColumn.Group("Fk_Alinea2Periodo"),
                                                    LinhaMatriculaNotasIntercalare.Fk_Alinea3PeriodoColumn.Group("Fk_Alinea3Periodo"),
                                                    LinhaMatriculaNotasIntercalare.Nota1PColumn.Group("Avaliacao1Periodo"),
                                                    LinhaMatriculaNotasIntercalare.Nota2PColumn.Group("Avaliacao2Periodo"),
                                                    LinhaMatriculaNotasIntercalare.Nota3PColumn.Group("Avaliacao3Periodo"),
                                                    LinhaMatriculaNotasIntercalare.Nota1PDescricaoColumn.Group("Avaliacao1PeriodoDescricao"),
                                                    LinhaMatriculaNotasIntercalare.Nota2PDescricaoColumn.Group("Avaliacao2PeriodoDescricao"),
                                                    LinhaMatriculaNotasIntercalare.Nota3PDescricaoColumn.Group("Avaliacao3PeriodoDescricao"),
                                                    LinhaMatriculaNotasIntercalare.Nota1PPositivaColumn.Group("Avaliacao1PeriodoPositiva"),
                                                    LinhaMatriculaNotasIntercalare.Nota2PPositivaColumn.Group("Avaliacao2PeriodoPositiva"),
                                                    LinhaMatriculaNotasIntercalare.Nota3PPositivaColumn.Group("Avaliacao3PeriodoPositiva"),
                                                    OfertaCurricular.Fk_TurmaColumn.Group("Fk_TurmaOferta"),
                                                    Curso.Fk_NivelEnsinoColumn.Group("Fk_NivelEnsino"),
                                                    Turma.AnoLectivoColumn.Group("AnoLectivo"),
                                            LinhaMatriculaNotasIntercalare.Nota1PFantasiaColumn.Group("Fantasia1P"),
                                            LinhaMatriculaNotasIntercalare.Nota2PFantasiaColumn.Group("Fantasia2P"),
                                            LinhaMatriculaNotasIntercalare.Nota3PFantasiaColumn.Group("Fantasia3P")) _
                    .From(LinhaMatricula.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                    .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                    .LeftOuterJoin(LinhaMatriculaNotasIntercalare.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                    .BuildSqlStatement()


            ' The filters go in HAVING rather than WHERE because they are appended after the built
            ' statement, which already groups; each filtered column is one of the grouped ones.
            ' Class, discipline and option group are bound as parameters, while the accepted line
            ' situations 1 and 8 are fixed in the text.
            Dim strSqlQuery As String = strSqlInicio & " HAVING " &
                                        OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma " & " AND " &
                                        MatrizCurricular.Columns.Fk_Disciplina & " = " & "@pkDisciplina " & " AND " &
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & "@pkGrupoOpcaoDisciplinar " & " AND " &
                                        LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN " & "(1, 8)"
            If (pksOfertaTurno.Count > 0) Then
                ' The shift restriction is added only when at least one positive key survived the
                ' earlier filter. With {5} it becomes "AND <shift column> IN" followed by the list
                ' built from those keys.
                strSqlQuery += " AND " & LinhaMatricula.Columns.Fk_OfertaTurno & " IN " & BuildIN(pksOfertaTurno, "")
            End If
            ' The curricular order column sets the order of the rows, and the loop keeps that
            ' order in the returned list.
            strSqlQuery += " ORDER BY " & MatrizCurricular.Columns.Ordem


            ' Only the three named parameters are bound here, so the statement must not reference
            ' any other parameter.
            Dim dt = SQL.Q(BdItem.DefaultConnectionString, strSqlQuery, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkDisciplina", pkDisciplina), SQL.Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar))
            ' These lookups are built once from the distinct values in the result so that the loop
            ' reads them from memory instead of querying per row. Later, situations are indexed by
            ' situation key and students by student key.
            Dim situacoes = UtilService.HashSituacao(dt.Distinct("Fk_SituacaoDaMatricula"))
            Dim alunosHash = UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))
            Dim turmaServ As New TurmaServiceNovoLayout()
            Dim dicVerificaAnoTurmaPelaTurma = turmaServ.VerificaAnoTurmaPelaTurma(pkTurma)
            Dim examesServ As New ExamesService()
            ' Assessment item keys from all three periods are merged into one lookup. Each row's
            ' keys, which become 0 when null, index it at the three lookups further down, so it
            ' needs an entry for every key looked up that way.
            Dim hashAlineas = UtilService.HashAvaliacaoAlineas(CType(dt.Distinct("Fk_Alinea1Periodo"), IEnumerable(Of Integer)).Concat(CType(dt.Distinct("Fk_Alinea2Periodo"), IEnumerable(Of Integer))).Concat(CType(dt.Distinct("Fk_Alinea3Periodo"), IEnumerable(Of Integer))).ToList())

            ' One service instance serves every row. Each row calls it three times, once per
            ' period number 1, 2 and 3, so a result of N rows makes 3N calls.
            Dim _PDAsService As New PDAsService()
            For Each dr As DataRow In dt.Rows

                Dim _pda = _PDAsService.DaPDAsEFaltasIntercalarAluno(dr.Try("FK_Matricula", 0), dr.Try("FK_Disciplina", 0), 1, False, dr.Try("Fk_GrupoOpcaoDisciplinar", 0))
                Dim _pda2 = _PDAsService.DaPDAsEFaltasIntercalarAluno(dr.Try("FK_Matricula", 0), dr.Try("FK_Disciplina", 0), 2, False, dr.Try("Fk_GrupoOpcaoDisciplinar", 0))
                Dim _pda3 = _PDAsService.DaPDAsEFaltasIntercalarAluno(dr.Try("FK_Matricula", 0), dr.Try("FK_Disciplina", 0), 3, False, dr.Try("Fk_GrupoOpcaoDisciplinar", 0))


                ' These two keys are read with CInt instead of Try, so a null value here throws
                ' rather than falling back to a default.
                Dim pkLM As Integer = CInt(dr("Pk_LinhaMatricula"))
                Dim pkAluno = CInt(dr("Fk_Aluno"))
                Dim pkAlinea1P = dr.Try("Fk_Alinea1Periodo", 0)
                Dim pkAlinea2P = dr.Try("Fk_Alinea2Periodo", 0)
                Dim pkAlinea3P = dr.Try("Fk_Alinea3Periodo", 0)

                ' The school year comes from the row and becomes 0 when it is null. The tuple is
                ' read as the exam's first-call mark, second-call mark and external flag, in that order.
                Dim t = examesServ.GetScores(pkAluno, pkDisciplina, dr.Try("AnoLectivo", 0), 1)

                ' Item1 is passed to the constructor right after the third period's absences.
                ' Item3 and Item2 follow the NEE flag, in that order. Note that the exam lookup
                ' uses the discipline parameter, not the row's discipline.
                Dim _pfexterno = t.Item1
                Dim _descricaoExterno = t.Item2
                Dim _positivaExterno = t.Item3


                ' Each period's assessment item key, 0 when null, selects the value and
                ' description that go into the DTO next to that period's mark.
                Dim alinea1P = hashAlineas(pkAlinea1P)
                Dim alinea2P = hashAlineas(pkAlinea2P)
                Dim alinea3P = hashAlineas(pkAlinea3P)

                ' For each period, justified absences and unjustified-plus-disciplinary absences
                ' come from that period's absence result.
                Dim faltasJust1 = _pda.FaltasJustificadas
                Dim faltasInjust1 = _pda.FaltasInjustificadasEDisciplinares

                Dim faltasJust2 = _pda2.FaltasJustificadas
                Dim faltasInjust2 = _pda2.FaltasInjustificadasEDisciplinares

                Dim faltasJust3 = _pda3.FaltasJustificadas
                Dim faltasInjust3 = _pda3.FaltasInjustificadasEDisciplinares


                ' The student key from the row indexes the identity lookup, which supplies the
                ' DTO's identity key, process number and name.
                Dim aluno = alunosHash(pkAluno)
                ' The situation defaults to 1 when null. A missing date falls back to a year-1900
                ' value, which the DTO turns into an empty string. For situation 1 the enrolment
                ' date replaces the situation date, so a row with situation 1 shows its enrolment
                ' date even if a situation date exists.
                Dim pkSitMat = dr.Try("Fk_SituacaoDaMatricula", 1)
                Dim dataSit = dr.Try(Of DateTime)("DataSituacao", New DateTime(1900, 1, 1))
                If pkSitMat = 1 Then
                    dataSit = dr.Try(Of DateTime)("DataMatricula", New DateTime(1900, 1, 1))
                End If

                ' The situation key, including the default of 1, must be present in the situation
                ' lookup, which supplies the description and abbreviation.
                Dim sitMatricula = situacoes(pkSitMat)

                Dim pkTurmaDaMatricula As Integer = dr.Try(Matricula.Columns.Fk_Turma, 0)

                ' The order number starts as the enrolment's own number in its class, and it is
                ' replaced only by the branch below.
                Dim numOrdem = dr.Try("NumeroOrdem", 0)

                '*******************************
                '*******************************
                ' BUSCAR NÚMERO ORDEM TURMA
                If pkTurma <> pkTurmaDaMatricula Then
                    ' This query runs only when the requested class differs from the class on the
                    ' enrolment. It looks up the extra record for the pair (requested class,
                    ' enrolment). For example, with class 10 requested and an enrolment in class
                    ' 12, it reads the record for class 10.
                    Dim secExtra = DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                        And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(CInt(dr(Matricula.Columns.Pk_Matricula))).
                                        ExecuteSingle(Of MatriculaSecundarioExtra)()
                    ' With no extra record, the enrolment's own order number is kept.
                    If secExtra IsNot Nothing Then
                        numOrdem = secExtra.Numeracao
                    End If
                End If
                '*******************************
                '*******************************


                Dim dto = New DTOAlunosNotasFaltasDisciplina(aluno.Pk_IdentAluno,
                                                             dr.Try("Fk_Matricula", 0),
                                                             numOrdem,
                                                             aluno.NumeroProcesso,
                                                             aluno.Nome,
                                                             If(dataSit.Year = 1900, "", dataSit.To_ddmmyyyy_ZeroPadded()),
                                                             dr.Try("Avaliacao1Periodo"),
                                                             dr.Try("Avaliacao1PeriodoDescricao"),
                                                             pkAlinea1P,
                                                             alinea1P.Valor,
                                                             alinea1P.Descricao,
                                                             faltasJust1,
                                                             faltasInjust1,
                                                             dr.Try("Avaliacao2Periodo"),
                                                             dr.Try("Avaliacao2PeriodoDescricao"),
                                                             pkAlinea2P,
                                                             alinea2P.Valor,
                                                             alinea2P.Descricao,
                                                             faltasJust2,
                                                             faltasInjust2,
                                                             dr.Try("Avaliacao3Periodo"),
                                                             dr.Try("Avaliacao3PeriodoDescricao"),
                                                            pkAlinea3P,
                                                            alinea3P.Valor,
                                                            alinea3P.Descricao,
                                                            faltasJust3,
                                                            faltasInjust3,
                                                             _pfexterno,
                                                             dr.Try(Of Boolean)("TransitaAno", False),
                                                             pkSitMat,
                                                             sitMatricula.Descricao,
                                                             sitMatricula.Abreviatura,
                                                             dr.Try(Of Boolean)("Avaliacao3PeriodoPositiva", False),
                                                             dr.Try(Of Boolean)("PIEF", False),
                                                             dr.Try(Of Boolean)("NEE", False),
                                                             _positivaExterno,
                                                             _descricaoExterno,
                                                             dr.Try(Of Boolean)("Avaliacao1PeriodoPositiva", False),
                                                             dr.Try(Of Boolean)("Avaliacao2PeriodoPositiva", False))

                ' The three constructed ("fantasia") marks are not constructor arguments, so they
                ' are set after construction from the aliased columns.
                dto.Nota1PFantasia = dr.Try("Fantasia1P")
                dto.Nota2PFantasia = dr.Try("Fantasia2P")
                dto.Nota3PFantasia = dr.Try("Fantasia3P")

                ' The enrolment line key is also set after construction, which links each DTO back
                ' to the grouped line it came from.
                dto.IdLinhaMatricula = pkLM


                ' One DTO is added per grouped row, so a student with several matching enrolment
                ' lines appears more than once.
                res.Add(dto)
            Next


            ' The list keeps the query's order, and it is empty when no row passed the filters.
            Return res
        End Function


    End Class


End Namespace
