' Maintains curriculum data for basic-education courses. It saves ENEB discipline codes per
' curricular matrix, keeps a course's training-contract clauses, and reads and writes workloads
' per matrix and year. It also resolves a course's official or non-official counterpart and counts
' classes and enrolments per course. Most methods build SubSonic queries over the DALENSINOBASICO
' records, and the rest send raw SQL through SQL.Q. The members share no state, and each call
' loads its own records. DaListaPKDisciplinasDoCursoOficialDoCurso is the one method that depends
' on another here: it takes the course key from DaCursoOficialDoCurso.
Imports TalroZo.DALDTOs.DTOResumoAbandonoTurmas
Imports TalroZo.DALDTOs
Imports Faturacao
Imports System.Web
Imports TalroZo.I9.Web
Imports Newtonsoft.Json
Imports CrystalDecisions.Shared
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports Profissional_DAL = BriteRix.DAL

Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>
        ''' Splits the incoming list into two groups. Entries with ID 0 mark matrices whose ENEB
        ''' rows are deleted, and the other entries are updated or created in memory. The deletions
        ''' run first and the batch save runs afterwards.
        ''' </summary>
        Public Sub GravaCodigosDisciplinasENEB(lDiscp As List(Of DTODisciplinaENEB), user As String, ip As String)
            Dim loghelper As LogService = New LogService(user, ip)
            Dim lDiscoENEB = New DALENSINOBASICO.DisciplinasENEBCollection()
            Dim listaMatriz = New List(Of Integer)
            For Each disc In lDiscp
                ' An ID of 0 means the matrix's ENEB row is removed, not given a code.
                If disc.ID = 0 Then
                    listaMatriz.Add(disc.PK_MatrizCurricular)
                Else
                    ' The record is looked up by its matrix foreign key, not by disc.ID. If no row
                    ' matches, the object stays new, which is why Fk_MatrizCurricular is assigned
                    ' again below.
                    Dim discENEB As New DALENSINOBASICO.DisciplinasENEB(DALENSINOBASICO.DisciplinasENEB.Columns.Fk_MatrizCurricular, disc.PK_MatrizCurricular)
                    ' The record goes to the log helper before Codigo is changed.
                    logHelper.SetLog("44AE5BFD-D882-448D-954A-24BD0778C60B", discENEB)
                    discENEB.Codigo = disc.Codigo
                    discENEB.Fk_MatrizCurricular = disc.PK_MatrizCurricular
                    lDiscoENEB.Add(discENEB)
                End If
            Next
            If listaMatriz.Count > 0 Then
                ' The rows about to be deleted are loaded and handed to the logger first, because
                ' the bulk delete below removes them without loading them.
                Dim novalista = (New DALENSINOBASICO.DisciplinasENEBCollection).Where(DALENSINOBASICO.DisciplinasENEB.Columns.Fk_MatrizCurricular, Comparison.In, listaMatriz).Load()
                logHelper.SetLog("BDC0A3C8-D1FA-43E8-9070-7476083D6406", novalista)
                ' A single DELETE with an IN list covers every matrix collected in the loop.
                CType(DALENSINOBASICO.DB.Delete, SubSonic.SqlQuery).From(DALENSINOBASICO.DisciplinasENEB.Schema).Where(DALENSINOBASICO.DisciplinasENEB.Columns.Fk_MatrizCurricular).In(listaMatriz).Execute()
            End If
            ' The batch save runs only after the delete, so updated rows are written once the
            ' marked matrices have been cleared.
            lDiscoENEB.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        ''' <summary>
        ''' Loads the school-grouping record by key, marks it active and saves it with the user
        ''' name.
        ''' </summary>
        Private Sub ActivarEscolaAgrupamento(ByVal pk As Integer, user As String)
            Dim escola = New DALIDENT.EscolasAgrupamento(pk)
            escola.Activa = True
            escola.Save(user)
        End Sub

        ''' <summary>
        ''' Reads the given course only to get its Codigo_Interno. It then searches the courses that
        ''' share that code and have CursoOficial = 0, and returns the key of one whose year range
        ''' covers anoLectivo, or 0 if none does.
        ''' </summary>
        Public Function GetCursoIdNaoOficialActivo(cursoIdOficial As Integer, anoLectivo As Integer) As Integer
            Dim curso As New DALENSINOBASICO.Curso(cursoIdOficial)
            Dim lista = CType(DALENSINOBASICO.DB.Select, SqlQuery).From(DALENSINOBASICO.Curso.Schema).
                                                                        Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(curso.Codigo_Interno).
                                                                        And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsEqualTo(0).
                                                                        ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)
            ' A row with no AnoLectivoFim is open-ended. For example, with rows (start 3, no end)
            ' and (start 6, end 9) and anoLectivo 7, both rows match. LastOrDefault then takes
            ' whichever comes last in the query's unordered result.
            Dim lastCurso = lista.LastOrDefault(Function(c) c.AnoLectivoInicio <= anoLectivo AndAlso (Not c.AnoLectivoFimHasValue OrElse c.AnoLectivoFim >= anoLectivo))
            If lastCurso IsNot Nothing Then
                Return lastCurso.Pk_Curso
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Returns a fixed map of ids to CEF type labels. The keys are not contiguous and are not
        ''' in label order (27 maps to T4), so callers must look up by key.
        ''' </summary>
        Public Function DaListaTiposCEFs() As Dictionary(Of Integer, String)
            Dim lista = New Dictionary(Of Integer, String)
            lista.Add(14, "T1A")
            lista.Add(15, "T1B")
            lista.Add(16, "T2")
            lista.Add(17, "T3")
            lista.Add(23, "T5")
            lista.Add(24, "T6")
            lista.Add(25, "CFC")
            lista.Add(27, "T4")
            Return lista
        End Function

        ''' <summary>
        ''' Returns every contract-clause row stored for the course, mapped onto
        ''' DTOContratoCursoCEF.
        ''' </summary>
        Public Function DaListaContratosCurso(ByVal pkCurso As Integer) As List(Of DALDTOs.DTOContratoCursoCEF)
            Return CType(DALENSINOBASICO.DB.Select, SubSonic.SqlQuery).From(DALENSINOBASICO.CursoContratoFormacao.Schema).
                        Where(DALENSINOBASICO.CursoContratoFormacao.Columns.Fk_Curso).IsEqualTo(pkCurso).
                        ExecuteTypedList(Of DALDTOs.DTOContratoCursoCEF)()
        End Function

        Public Sub ApagaClausulaContratoCurso(ByVal pkcontrato As Integer)
            ' Deletes the clause by its primary key without loading it first.
            SubSonic.ActiveRecord(Of DALENSINOBASICO.CursoContratoFormacao).Delete(pkcontrato)
        End Sub

        ''' <summary>
        ''' Loads the clause by pkContrato, overwrites all four fields and saves it. When the key
        ''' matches no row, the object stays new, so Save inserts it and the key returned is the
        ''' newly generated one.
        ''' </summary>
        Public Function GravaContratoCurso(ByVal pkContrato As Integer, ByVal fkCurso As Integer, ByVal clausula As String, ByVal titulo As String, ByVal contrato As String) As Integer
            Dim contrat As New DALENSINOBASICO.CursoContratoFormacao(pkContrato)
            contrat.Fk_Curso = fkCurso
            contrat.Clausula = clausula
            contrat.TituloClausula = titulo
            contrat.Contrato = contrato
            contrat.Save()
            Return contrat.Pk_CursoContratoFormacao
        End Function

        Public Function DaCargaHorariaPelaMatrizCurricularETurma(ByVal pkmatrizcurricular As Integer, idTurma As Integer) As Double
            ' Reads the class's year with a scalar query so that the same matrix-and-year lookup
            ' as DaCargaHorariaPelaMatrizCurricular can be used.
            Dim idAno As Integer = CType(DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Fk_Ano).From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma), SubSonic.SqlQuery).ExecuteScalar(Of Integer)()
            ' Expects exactly one distribution row for the matrix-and-year pair, and returns its
            ' CargaHoraria.
            Dim distr As DALENSINOBASICO.DistribuicaoCurricular = CType(DALENSINOBASICO.DB.Select, SubSonic.SqlQuery).From(DALENSINOBASICO.DistribuicaoCurricular.Schema).
                        Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(pkmatrizcurricular).
                        And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(idAno).ExecuteSingle(Of DALENSINOBASICO.DistribuicaoCurricular)
            Return distr.CargaHoraria
        End Function

        ''' <summary>
        ''' Same lookup as DaCargaHorariaPelaMatrizCurricularETurma, but the year id is given
        ''' directly instead of being read from a class.
        ''' </summary>
        Public Function DaCargaHorariaPelaMatrizCurricular(ByVal pkmatrizcurricular As Integer, ByVal idAno As Integer) As Double
            Dim distr As DALENSINOBASICO.DistribuicaoCurricular = CType(DALENSINOBASICO.DB.Select, SubSonic.SqlQuery).From(DALENSINOBASICO.DistribuicaoCurricular.Schema).
                        Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(pkmatrizcurricular).
                        And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(idAno).ExecuteSingle(Of DALENSINOBASICO.DistribuicaoCurricular)
            Return distr.CargaHoraria
        End Function

        ''' <summary>
        ''' Pairs the matrix's total workload, as the key, with the full name of its discipline, as
        ''' the value.
        ''' </summary>
        Public Function DaDisciplinaECargaTotalPelaMatrizCurricular(ByVal pkmatrizcurricular As Integer) As KeyValuePair(Of Double, String)
            Dim curr As New DALENSINOBASICO.MatrizCurricular(pkmatrizcurricular)
            Dim disc As New DALENSINOBASICO.Disciplina(curr.Fk_Disciplina)
            Return New KeyValuePair(Of Double, String)(curr.CargaHorariaTotal, disc.NomeExtenso)
        End Function

        Public Sub GravaCargaHorariaNaMatriz(ByVal pkmatrizcurricular As Integer, ByVal carga As Double)
            Dim curr As New DALENSINOBASICO.MatrizCurricular(pkmatrizcurricular)
            ' CInt rounds half to even, so 2.5 is stored as 2 and 3.5 as 4. Any fractional part of
            ' carga is lost.
            curr.CargaHorariaTotal = CInt(carga)
            curr.Save()
        End Sub

        ''' <summary>
        ''' Finds the official course that corresponds to a course. A key of 0 gives an empty DTO at
        ''' once.
        ''' </summary>
        Public Function DaCursoOficialDoCurso(ByVal pkCurso As Integer) As DALDTOs.DTOCursos
            If pkCurso = 0 Then
                Return New DALDTOs.DTOCursos
            End If
            Dim servicoTurmas = New TurmaServiceNovoLayout
            Dim curso = New DALENSINOBASICO.Curso(pkCurso)
            Dim nivel = servicoTurmas.VerificaNivel(curso.Fk_NivelEnsino)
            ' VerificaNivel returns flags indexed by NivelEnsino. Secondary and CEF courses are
            ' matched by DecretoLei, and all other levels by Nome.
            Dim is2cicloECef = nivel(NivelEnsino.Secundario) OrElse nivel(NivelEnsino.CEF)
            Dim cursoOficial As DALENSINOBASICO.Curso = Nothing
            ' When there is no internal code, the official course is found by matching attributes.
            ' Otherwise it is found through the shared Codigo_Interno.
            If curso.Codigo_Interno = 0 Then
                Dim query = CType(DALENSINOBASICO.DB.Select, SubSonic.SqlQuery).From(DALENSINOBASICO.Curso.Schema).
                        Where(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0)
                If is2cicloECef Then
                    ' And/IsEqualTo adds the constraint to query itself, so the return value need
                    ' not be kept.
                    query.And(DALENSINOBASICO.Curso.Columns.DecretoLei).IsEqualTo(curso.DecretoLei)
                Else
                    query.And(DALENSINOBASICO.Curso.Columns.Nome).IsEqualTo(curso.Nome)
                End If
                ' Besides the decree or name, the official course must also match the level,
                ' evaluation type, school, CEF area, professional outcome and CurriculoAcores.
                query.And(DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino).IsEqualTo(curso.Fk_NivelEnsino).
                        And(DALENSINOBASICO.Curso.Columns.Fk_TipoAvaliacao).IsEqualTo(curso.Fk_TipoAvaliacao).
                        And(DALENSINOBASICO.Curso.Columns.Fk_Escola).IsEqualTo(curso.Fk_Escola).
                        And(DALENSINOBASICO.Curso.Columns.Fk_CEFAreaFormacao).IsEqualTo(curso.Fk_CEFAreaFormacao).
                        And(DALENSINOBASICO.Curso.Columns.SaidaProfissional).IsEqualTo(curso.SaidaProfissional).
                        And(DALENSINOBASICO.Curso.Columns.CurriculoAcores).IsEqualTo(curso.CurriculoAcores)
                cursoOficial = query.ExecuteSingle(Of DALENSINOBASICO.Curso)
            Else
                cursoOficial = CType(DALENSINOBASICO.DB.Select, SubSonic.SqlQuery).From(DALENSINOBASICO.Curso.Schema).
                        Where(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0).
                        And(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(curso.Codigo_Interno).ExecuteSingle(Of DALENSINOBASICO.Curso)
            End If
            ' A blank Curso stands in when nothing matched. The DTO is then built from default
            ' values, with PK_Curso 0.
            If cursoOficial Is Nothing Then
                cursoOficial = New DALENSINOBASICO.Curso
            End If
            ' The level abbreviation and designation come from the official course's level, not
            ' from the original course's level.
            Dim nivelOficial = New DALMISI.NivelEnsino(cursoOficial.Fk_NivelEnsino)
            Return New DALDTOs.DTOCursos(cursoOficial.Pk_Curso, cursoOficial.Nome, cursoOficial.Abreviatura, cursoOficial.DecretoLei, cursoOficial.Fk_NivelEnsino, nivelOficial.Abreviatura, nivelOficial.Designacao, cursoOficial.CursoOficial, cursoOficial.SaidaProfissional, cursoOficial.Fk_CEFAreaFormacao, False, cursoOficial.CurriculoAcores, cursoOficial.AnoLectivoInicio, cursoOficial.AnoLectivoFim, cursoOficial.Fk_ProfessorDirectorCurso, cursoOficial.Codigo_Interno, False, cursoOficial.CursoComUC)
        End Function

        ''' <summary>
        ''' Takes the official course's key from DaCursoOficialDoCurso and lists the discipline of
        ''' every matrix under that course. No Distinct is applied, and a result with PK 0 queries
        ''' matrices with Fk_Curso 0.
        ''' </summary>
        Public Function DaListaPKDisciplinasDoCursoOficialDoCurso(ByVal pkcurso As Integer) As List(Of Integer)
            Dim pkcursoOficial As Integer = Me.DaCursoOficialDoCurso(pkcurso).PK_Curso
            Return (New DALENSINOBASICO.MatrizCurricularCollection).Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, pkcursoOficial).Load().Select(Function(x) x.Fk_Disciplina).ToList()
        End Function

        ''' <summary>
        ''' Returns a map from course key to a pair: the number of distinct classes and the number
        ''' of distinct enrolments in anoLectivo. Courses marked Profij are left out of the query.
        ''' </summary>
        Public Function DaTurmasEAlunosPorCurso(ByVal lcursos As List(Of DALDTOs.DTOCursos), anoLectivo As Integer) As Dictionary(Of Integer, Tuple(Of Integer, Integer))
            Dim res As New Dictionary(Of Integer, Tuple(Of Integer, Integer))
            ' An empty input returns an empty map without touching the database.
            If Not lcursos.Any() Then Return res

            ' The course keys and the enrolled-status ids are turned into comma-separated lists
            ' that are placed straight into the SQL text below.
            Dim csv = lcursos.Where(Function(c) Not c.Profij).Select(Function(c) c.PK_Curso).Distinct.ToCsv
            Dim csvSituacoesMatriculado = New GLOBAL_.UtilService().GetSituacoesMatriculado.ToCsv

            'Query com selecionadas
            Dim consulta = DB.Select(MatrizCurricular.Columns.Fk_Curso,
                                "Count(Distinct " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & ") AS Fk_Turma",
                                "Count(Distinct " & LinhaMatricula.Columns.Fk_Matricula & ") AS Fk_Matricula") _
                .From(MatrizCurricular.Schema) _
                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .LeftOuterJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .LeftOuterJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .BuildSqlStatement()

            ' The WHERE clause and the GROUP BY are appended as text after BuildSqlStatement, and
            ' only anoLectivo is bound as a parameter. The "is null" test keeps rows from the left
            ' joins that have no enrolment, so classes without students still count toward the
            ' class total.
            consulta += $"where {MatrizCurricular.Columns.Fk_Curso} in (-1, {csv}) " &
                   $"and {Turma.Columns.AnoLectivo} = @anoLectivo " &
                   $"and ({Matricula.Columns.Fk_SituacaoDaMatricula} is null or {Matricula.Columns.Fk_SituacaoDaMatricula} in (-1, {csvSituacoesMatriculado})) " &
                   " group by fk_curso"
            Dim dt = SQL.Q(BdItem.BD_ALUNOS, consulta, SQL.Parameter("anoLectivo", anoLectivo))
            For Each row As DataRow In dt.Rows
                ' The aliases Fk_Turma and Fk_Matricula hold counts, not ids. A course with 3
                ' classes and 40 enrolments becomes res(course) = (3, 40). Rows whose course reads
                ' as 0 are skipped, and courses with no rows get no entry.
                Dim fk_curso = row.Try(MatrizCurricular.Columns.Fk_Curso, 0)
                If fk_curso = 0 Then Continue For
                Dim fk_turma = row.Try(OfertaCurricular.Columns.Fk_Turma, 0)
                Dim fk_matricula = row.Try(LinhaMatricula.Columns.Fk_Matricula, 0)
                ' Assigning through the indexer instead of Add avoids an exception if a course key
                ' appears more than once.
                res(fk_curso) = Tuple.Create(fk_turma, fk_matricula)
            Next
            Return res
        End Function


        ''' <summary>
        ''' Funçao que vai buscar as cargas horarias definidas para um ano de um curso, independente da turma
        ''' </summary>
        ''' <param name="pkCurso">Id do Curso</param>
        ''' <param name="fkAno">Id do Ano</param>
        Public Function CursoTemCargaHorariaParaAno(ByVal pkCurso As Integer, ByVal fkAno As Integer) As Boolean
            ' Only distribution rows with CargaHoraria above 0 count, so a year set up with zero
            ' hours returns False.
            Dim ds As DataSet = CType(DB.Select, SubSonic.SqlQuery).From(DALENSINOBASICO.DistribuicaoCurricular.Schema).
                                InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso).
                                And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(fkAno).
                                And(DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria).IsGreaterThan(0).
                                ExecuteDataSet()
            Return ds.Tables(0).Rows.Count > 0
        End Function

        Public Function DaAnosDaMatriz(ByVal idMatriz As Integer) As List(Of Integer)
            Dim dt As DataTable = CType(DB.Select(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).
                    From(DALENSINOBASICO.DistribuicaoCurricular.Schema).
                    Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz),
                    SqlQuery).ExecuteDataSet().Tables(0)
            ' A matrix with no distribution rows gives an empty list. Otherwise, each year id
            ' appears once.
            If dt.Rows.Count <= 0 Then Return New List(Of Integer)
            Return dt.Distinct(Of Integer)(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano)
        End Function

        Public Function GetNivelEnsinoProfissional() As DALMISI.NivelEnsino
            ' Always builds the level from the fixed key 46.
            Return New DALMISI.NivelEnsino(46)
        End Function

        ''' <summary>
        ''' Returns the classes that have a curricular offer under any matrix of a course whose
        ''' director is idProfessor.
        ''' </summary>
        Public Shared Function GetTurmasDC(idProfessor As Integer) As List(Of Integer)
            Return SQL.Q(BdItem.BD_ALUNOS,
                 "select distinct fk_turma from c_curso " &
                 "join c_matrizcurricular on pk_curso = fk_curso " &
                 "join m_ofertacurricular on pk_matrizcurricular = fK_MatrizCurricular " &
                 "where FK_ProfessorDirectorCurso = @idProfessor ",
                 SQL.Parameter("idProfessor", idProfessor)).
                 Distinct("fk_turma")
        End Function

        Public Shared Function GetTurmasDCPro(idProf As Integer) As List(Of Integer)
            ' In the Profissional_DAL model, the class itself stores the course director, so no
            ' join through the curriculum is needed.
            Dim Query = (New Profissional_DAL.TurmaCollection).Where(Profissional_DAL.Turma.Columns.Fk_ProfessorDirectorCurso, idProf)
            Dim list = Query.Load().GetList

            Return list.Select(Function(x) x.Pk_Turma).Distinct.ToList()
        End Function

        Public Shared Function GetListaAlunosDisciplina(idOfertaCurricular As Integer, app As BdItem) As Dictionary(Of Integer, String)
            ' Joins the student identity table in the database named by
            ' SQL.GetBdName(BdItem.BD_GERAL) to get names. Only enrolments with
            ' FK_SituacaoMatricula = 1 are included.
            Dim consulta = $"select distinct PK_LinhaMatricula, Nome from m_matricula " &
                $"join M_LinhaMatricula on PK_Matricula = FK_Matricula " &
                $"join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno " &
                $"join {SQL.GetBdName(BdItem.BD_GERAL)}.dbo.I_IdentAluno on FK_Aluno = PK_IdentAluno " &
                $"where FK_OfertaCurricular = @idOfertaCurricular " &
                $" and FK_SituacaoMatricula = 1 "
            Dim dt = SQL.Q(app, consulta, SQL.Parameter("idOfertaCurricular", idOfertaCurricular))
            ' The result is keyed by enrolment line, not by student, so the same name can appear
            ' under several keys.
            Return dt.ToDictionary("PK_LinhaMatricula", "Nome")
        End Function


        ''' <summary>
        ''' The list is read from the persisted model "PLNM#Disciplinas". On the first call it is
        ''' seeded with three default entries and saved, and later calls return whatever is stored.
        ''' </summary>
        Public Shared Function GetModelDisciplinasPLNM() As List(Of String)
            Dim list = NewModelPersistence.DeSerializeModel(Of List(Of String))("PLNM#Disciplinas")
            If list Is Nothing Then
                list = New List(Of String) From {"Português Líng", "PLNM", "LPNM"}
                NewModelPersistence.SerializeModel(list, "PLNM#Disciplinas")
            End If
            Return list
        End Function

        Public Function GetNomeCurso(idCurriculo As Integer) As String
            Return CType(DALENSINOBASICO.DB.Select(DALENSINOBASICO.Curso.Columns.Nome).
                    From(DALENSINOBASICO.Curso.Schema).Where(DALENSINOBASICO.Curso.Columns.Pk_Curso).IsEqualTo(idCurriculo),
                    SubSonic.SqlQuery).ExecuteScalar(Of String)()
        End Function

        Public Shared Function GetDCIdMatriculaIdLinhaMatriculaPLNM(idsMatricula As List(Of Integer)) As Dictionary(Of Integer, Integer)
            ' An empty list returns at once, because an empty IN () would not be valid SQL.
            If idsMatricula.Count = 0 Then Return New Dictionary(Of Integer, Integer)
            ' The ids are integers joined straight into the IN list. Rows are limited to
            ' FK_SituacaoMatricula = 1 and discipline 379, and the result is keyed by
            ' Pk_Matricula.
            Return SQL.Q(BdItem.BD_ALUNOS,
                 "select distinct Pk_Matricula, PK_LinhaMatricula from M_Matricula " &
                 "inner join M_LinhaMatricula on M_Matricula.PK_Matricula = M_LinhaMatricula.fk_matricula " &
                 "inner join M_OfertaTurno On M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                 "inner join M_OfertaCurricular on M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                 "inner Join C_MatrizCurricular On M_OfertaCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                 "where PK_Matricula IN (" & String.Join(", ", idsMatricula) & ") and FK_SituacaoMatricula = 1 and FK_Disciplina = 379",
                 SQL.EmptyParam).
                 ToDictionary(Of Integer, Integer)("Pk_Matricula", "PK_LinhaMatricula")
        End Function

        Partial Public Class MatrizCurricularLicenciatura
            ''' <summary>
            ''' Holds the four keys that link a matrix, its discipline, a distribution row and a
            ''' year.
            ''' </summary>
            Public Property MatrizCurricularId As Integer
            Public Property DisciplinaId As Integer
            Public Property DistribuicaoCurricularId As Integer
            Public Property AnoId As Integer
        End Class
    End Class
End Namespace
