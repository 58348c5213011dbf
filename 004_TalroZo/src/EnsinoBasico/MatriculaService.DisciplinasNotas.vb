' Builds one notes-and-absences DTO per subject line of a single enrolment in a single class. The
' data comes from several sources: a parameterised SQL query for the subject lines and their three
' period grades, a second query for the student's exam records in the school year, lookup
' dictionaries for enrolment situations and grade alíneas, and class-wide PDA and absence lists
' for periods 1 to 3. Everything is fetched up front and then joined in memory inside one loop
' over the subject rows. The lookup dictionaries are built from the main query's result, so that
' query must run before them and before the loop.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper

Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class MatriculaService

#Region "Disciplinas"

        ' Devolve uma lista de DISCIPLINAS-MATRICULA-NOTAS-FALTAS com todos os dados necessários de um aluno numa TURMA
        ' Esta lista de DTOs serve para colocar as NOTAS-FALTAS de um aluno numa turma.
        Public Function DaListaDisciplinasAlunoParaNotas(pkMatricula As Integer,
                                                         pkTurma As Integer,
                                                         datasLectivas As List(Of Date),
                                                         anoLectivo As Integer) As List(Of DTODisciplinaNotasFaltasAluno)

            ' Accumulator for the result, filled in the row order of the main query, so it follows
            ' the curricular matrix Ordem. It is returned empty when no subject line matches.
            Dim disciplinasComNotas As New List(Of DTODisciplinaNotasFaltasAluno)

            ' Starts from LinhaMatricula and inner-joins turn offer, curricular offer, matrix,
            ' course, subject and enrolment, so a line missing any of these is dropped.
            ' LinhaMatriculaNota is left-joined, so lines with no grade record still appear with
            ' null grade columns. The WHERE text is appended after BuildSqlStatement with named
            ' parameters. It keeps only this enrolment, curricular offers of this class and lines
            ' whose situation is 1. The aliases are the column names read later through Try, so
            ' renaming one here requires changing the matching read below.
            Dim strQuery As String = DB.Select( _
            "DISTINCT " & LinhaMatricula.Columns.Pk_LinhaMatricula & " Pk_LinhaMatricula" _
            , LinhaMatricula.Columns.TransitaAno & " TransitaAno" _
            , LinhaMatricula.Columns.Fk_SituacaoMatricula _
            , MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina" _
            , MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar" _
            , MatrizCurricular.Columns.Ordem _
            , Disciplina.Columns.NomeExtenso & " NomeExtenso" _
            , OfertaTurno.Columns.Numero & " Numero" _
            , Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_SituacaoDaMatricula" _
            , Matricula.Fk_TurmaColumn.QualifiedName _
            , Matricula.Columns.Pk_Matricula _
            , LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & " Fk_Alinea1Periodo" _
            , LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & " Fk_Alinea2Periodo" _
            , LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " Fk_Alinea3Periodo" _
            , LinhaMatriculaNota.Columns.Nota1P & " Avaliacao1Periodo" _
            , LinhaMatriculaNota.Columns.Nota2P & " Avaliacao2Periodo" _
            , LinhaMatriculaNota.Columns.Nota3P & " Avaliacao3Periodo" _
            , LinhaMatriculaNota.Columns.Nota1PDescricao & " Avaliacao1PeriodoDescricao" _
            , LinhaMatriculaNota.Columns.Nota2PDescricao & " Avaliacao2PeriodoDescricao" _
            , LinhaMatriculaNota.Columns.Nota3PDescricao & " Avaliacao3PeriodoDescricao" _
            , LinhaMatriculaNota.Columns.Nota1PPositiva & " Avaliacao1PeriodoPositiva" _
            , LinhaMatriculaNota.Columns.Nota2PPositiva & " Avaliacao2PeriodoPositiva" _
            , LinhaMatriculaNota.Columns.Nota3PPositiva & " Avaliacao3PeriodoPositiva" _
            , Curso.Columns.Fk_NivelEnsino & " Fk_NivelEnsino" _
            , LinhaMatriculaNota.Columns.Nota1PFantasia & " Fantasia1P" _
            , LinhaMatriculaNota.Columns.Nota2PFantasia & " Fantasia2P" _
            , LinhaMatriculaNota.Columns.Nota3PFantasia & " Fantasia3P" _
            ).From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .BuildSqlStatement _
            & " WHERE " _
            & Matricula.Columns.Pk_Matricula & " = @pkMatricula AND " _
            & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " _
            & LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 1" _
            & " ORDER BY " & MatrizCurricular.Columns.Ordem

            ' Obter serviço de Util
            Dim servicoUtil As New UtilService

            Dim dtDisciplinasAluno As DataTable

            ' Runs the query on the Basico provider, binding @pkMatricula and @pkTurma by name
            ' instead of concatenating values into the SQL.
            dtDisciplinasAluno = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, strQuery, SQL.Parameter("pkMatricula", pkMatricula), SQL.Parameter("pkTurma", pkTurma))

            ' Obter Situacao da matricula
            Dim hashSituacoes = UtilService.HashSituacao(dtDisciplinasAluno.Distinct("Fk_SituacaoDaMatricula"))


            Dim turmaService As New TurmaServiceNovoLayout

            Dim dadosNiveisEnsino = turmaService.VerificaAnoTurmaPelaTurma(pkTurma)

            REM ' Obter as notas das disciplinas com exame
            Dim dtNotasExame As DataTable

            ' Exam records are matched through the student (Fk_Aluno), not through the enrolment
            ' line. Both the exam record and the enrolment's class must belong to anoLectivo. The
            ' first-phase grade is aliased Fk_NotaExame and later becomes the exam code, while the
            ' second-phase grade becomes the exam grade.
            dtNotasExame = DB.Select( _
                                        "DISTINCT " & RegistoExame.Columns.NotaExame1Fase & " Fk_NotaExame", _
                                        RegistoExame.Columns.Fk_Disciplina & " Fk_Disciplina", _
                                        RegistoExame.Columns.AlunoExterno & " Externo", _
                                        RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase" _
                                        ).From(RegistoExame.Schema) _
                                        .InnerJoin(Matricula.Fk_AlunoColumn, RegistoExame.Fk_AlunoColumn) _
                                        .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                        .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula) _
                                        .And(RegistoExame.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                        .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                        .ExecuteDataSet().Tables(0)

            REM ' Obter os dados das notas necessárias
            Dim dicAvaliacoesAlineas As Dictionary(Of Integer, TabelaAvaliacaoAlinea)

            ' Collects the distinct alínea keys of all three period columns into one list and
            ' turns it into a dictionary keyed by alínea pk. The loop indexes this dictionary with
            ' each row's keys, which fall back to 0 when null. It must therefore hold every such
            ' key, or the indexer throws KeyNotFoundException.
            dicAvaliacoesAlineas = UtilService.HashAvaliacaoAlineas( _
                (dtDisciplinasAluno.Distinct("Fk_Alinea1Periodo") _
                    .Concat(dtDisciplinasAluno.Distinct("Fk_Alinea2Periodo")) _
                    .Concat(dtDisciplinasAluno.Distinct("Fk_Alinea3Periodo"))) _
                    .ToList _
                )

            ' Obter PDAs da matrícula e as faltas.

            Dim pdaService As New PDAsService

            ' Obter Pdas e faltas do 1P da Matrícula
            Dim tudo1P As List(Of DTOPDAFaltasAluno) = pdaService.DaPDAsEFaltasTurma(pkTurma, 1, False, True)

            ' Period-1 PDA and absence data is loaded once for the whole class and grouped by
            ' (enrolment, subject). Tuple equality compares values, so the fresh Tuple.Create
            ' built in the loop finds the same group. This replaces one query per subject with one
            ' query per period.
            Dim pdaFaltas1PorTurma = tudo1P.ToLookup(Function(x) Tuple.Create(x.PK_Matricula, x.PK_Disciplina))

            ' Obter faltas e PDAS do 2P
            Dim tudo2P As List(Of DTOPDAFaltasAluno) = pdaService.DaPDAsEFaltasTurma(pkTurma, 2, False, True)

            ' Same grouping for period 2. The loop looks it up with the same (enrolment, subject)
            ' key.
            Dim pdaFaltas2PorTurma = tudo2P.ToLookup(Function(x) Tuple.Create(x.PK_Matricula, x.PK_Disciplina))

            ' Obter Faltas e PDAS do 3P
            Dim tudo3P As List(Of DTOPDAFaltasAluno) = pdaService.DaPDAsEFaltasTurma(pkTurma, 3, False, True)

            ' Same grouping for period 3, completing the three lookups the loop reads.
            Dim pdaFaltas3PorTurma = tudo3P.ToLookup(Function(x) Tuple.Create(x.PK_Matricula, x.PK_Disciplina))


            ' Each row is one subject line of the enrolment. Grades, alíneas, exam data, absences
            ' and situation are resolved for it and packed into one DTO.
            For Each rowDisciplina As DataRow In dtDisciplinasAluno.Rows

                Dim rowDisc As DataRow = rowDisciplina

                ' The second argument of Try is the fallback, so a missing or null value yields 0.
                Dim pkLinhaMatricula As Integer = rowDisciplina.Try("Pk_LinhaMatricula", 0)
                Dim pkDisciplina As Integer = rowDisciplina.Try("Fk_Disciplina", 0)

                '' PDA e Faltas dos 3 períodos
                Dim pdaFaltas1P As DTOPDAFaltasAluno = pdaFaltas1PorTurma(Tuple.Create(pkMatricula, pkDisciplina)).FirstOrDefault
                ' Indexing an ILookup with an absent key returns an empty sequence rather than
                ' throwing, so FirstOrDefault gives Nothing when the class data has no entry for
                ' this subject. When several entries exist, only the first is used.
                Dim pdaFaltas2P As DTOPDAFaltasAluno = pdaFaltas2PorTurma(Tuple.Create(pkMatricula, pkDisciplina)).FirstOrDefault
                Dim pdaFaltas3P As DTOPDAFaltasAluno = pdaFaltas3PorTurma(Tuple.Create(pkMatricula, pkDisciplina)).FirstOrDefault

                ' Os campos com PDAs e Faltas são opcionais e é necessário Instanciar antes de aceder às mesmas.
                If pdaFaltas1P Is Nothing Then pdaFaltas1P = New DTOPDAFaltasAluno
                ' Replacing Nothing with an empty DTO lets the absence reads below run without a
                ' null check for subjects without PDA or absence records.
                If pdaFaltas2P Is Nothing Then pdaFaltas2P = New DTOPDAFaltasAluno
                If pdaFaltas3P Is Nothing Then pdaFaltas3P = New DTOPDAFaltasAluno

                REM ' Obter Alineas
                Dim pkAlineaBase1P As Integer = rowDisciplina.Try("Fk_Alinea1Periodo", 0)
                ' The alínea keys come from the left-joined grade record. A line without one gets
                ' key 0, which is then looked up in dicAvaliacoesAlineas.
                Dim pkAlineaBase2P As Integer = rowDisciplina.Try("Fk_Alinea2Periodo", 0)
                Dim pkAlineaBase3P As Integer = rowDisciplina.Try("Fk_Alinea3Periodo", 0)

                ' Defaults used when the student has no exam record for this subject: empty code,
                ' empty grade, not external.
                Dim codigoExame As String = ""
                Dim notaExame As String = ""

                ' Defaults to False so a subject with no exam record is reported as not external.
                Dim exameExterno As Boolean = False

                ' The filter is built by concatenating the integer subject pk into a
                ' DataTable.Select expression. When several exam rows match, for example both
                ' phases differing across DISTINCT rows, only the first is read.
                Dim selectedRows As DataRow() = dtNotasExame.Select("Fk_Disciplina = " & pkDisciplina)
                If selectedRows.Count > 0 Then
                    ' The first-phase grade is read as a string with "0" as its fallback, whereas
                    ' the second-phase grade uses Try's own default.
                    codigoExame = selectedRows(0).Try(Of String)("Fk_NotaExame", "0")
                    notaExame = selectedRows(0).Try("NotaExame2Fase")
                    exameExterno = selectedRows(0).Try(Of Boolean)("Externo", False)
                End If

                ' ----------------------------------------------------------------
                '           Faltas e PDAs
                ' ----------------------------------------------------------------

                ' ----------------------------------------------------------------
                '           Extração das disciplinas com Notas
                ' ----------------------------------------------------------------

                Dim alinea1P As TabelaAvaliacaoAlinea = dicAvaliacoesAlineas(pkAlineaBase1P)
                ' Each period's alínea supplies its Valor and Descricao to the DTO, and a key
                ' absent from the dictionary throws here.
                Dim alinea2P As TabelaAvaliacaoAlinea = dicAvaliacoesAlineas(pkAlineaBase2P)
                Dim alinea3P As TabelaAvaliacaoAlinea = dicAvaliacoesAlineas(pkAlineaBase3P)

                ' For a subject without PDA data these come from the freshly created empty DTO.
                Dim faltasJustificadas1P As Integer = pdaFaltas1P.FaltasJustificadas
                Dim faltasInjustificadas1P As Integer = pdaFaltas1P.FaltasInjustificadasEDisciplinares

                Dim faltasJustificadas2P As Integer = pdaFaltas2P.FaltasJustificadas
                Dim faltasInjustificadas2P As Integer = pdaFaltas2P.FaltasInjustificadasEDisciplinares

                Dim faltasJustificadas3P As Integer = pdaFaltas3P.FaltasJustificadas
                Dim faltasInjustificadas3P As Integer = pdaFaltas3P.FaltasInjustificadasEDisciplinares

                ' A null enrolment situation falls back to 1. The same key then indexes
                ' hashSituacoes for its description, so that key must be present there.
                Dim pkSituacaoMat As Integer = rowDisciplina.Try("Fk_SituacaoDaMatricula", 1)
                ' The constructor is positional, so the argument order must match its parameter
                ' list exactly. The order is identity fields first, then per period the grade, its
                ' description, alínea pk, alínea value and description, justified absences and
                ' unjustified-plus-disciplinary absences, then exam code, transition, situation pk
                ' and description, three positive flags, external flag, second-phase grade and
                ' option group. The first argument is always 0.
                Dim disciplinaNotasFaltas = New DTODisciplinaNotasFaltasAluno(0,
                                                                              pkDisciplina,
                                                                              pkLinhaMatricula,
                                                                              rowDisciplina.Try("NomeExtenso"),
                                                                              rowDisciplina.Try("Numero", 0),
                                                                              rowDisciplina.Try("Avaliacao1Periodo"),
                                                                              rowDisciplina.Try("Avaliacao1PeriodoDescricao"),
                                                                              pkAlineaBase1P,
                                                                              alinea1P.Valor,
                                                                              alinea1P.Descricao,
                                                                              faltasJustificadas1P,
                                                                              faltasInjustificadas1P,
                                                                              rowDisciplina.Try("Avaliacao2Periodo"),
                                                                              rowDisciplina.Try("Avaliacao2PeriodoDescricao"),
                                                                              pkAlineaBase2P,
                                                                              alinea2P.Valor,
                                                                              alinea2P.Descricao,
                                                                              faltasJustificadas2P,
                                                                              faltasInjustificadas2P,
                                                                              rowDisciplina.Try("Avaliacao3Periodo"),
                                                                              rowDisciplina.Try("Avaliacao3PeriodoDescricao"),
                                                                              pkAlineaBase3P,
                                                                              alinea3P.Valor,
                                                                              alinea3P.Descricao,
                                                                              faltasJustificadas3P,
                                                                              faltasInjustificadas3P,
                                                                              codigoExame,
                                                                              rowDisciplina.Try(Of Boolean)("TransitaAno", False),
                                                                              pkSituacaoMat,
                                                                              hashSituacoes(pkSituacaoMat).Descricao,
                                                                              rowDisciplina.Try(Of Boolean)("Avaliacao1PeriodoPositiva", False),
                                                                              rowDisciplina.Try(Of Boolean)("Avaliacao2PeriodoPositiva", False),
                                                                              rowDisciplina.Try(Of Boolean)("Avaliacao3PeriodoPositiva", False),
                                                                              exameExterno,
                                                                              notaExame,
                                                                              rowDisciplina.Try("Fk_GrupoOpcaoDisciplinar", 0)
                                                         )

                ' The Fantasia values are not constructor parameters, so they are assigned on the
                ' built DTO before it is added to the list.
                disciplinaNotasFaltas.Fantasia1P = rowDisciplina.Try("Fantasia1P")

                disciplinaNotasFaltas.Fantasia2P = rowDisciplina.Try("Fantasia2P")

                disciplinaNotasFaltas.Fantasia3P = rowDisciplina.Try("Fantasia3P")

                ' Adding the DTO inside the loop keeps one entry per subject row.
                disciplinasComNotas.Add(disciplinaNotasFaltas)


            Next

            ' One DTO per row of the main query. DISTINCT applies to the whole selected row, so
            ' one subject line appearing with differing joined values yields more than one DTO.
            Return disciplinasComNotas
        End Function
#End Region

    End Class

End Namespace
