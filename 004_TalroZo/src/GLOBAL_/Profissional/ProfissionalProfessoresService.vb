' Reads teacher-related data from the school database: the students enrolled in a class for one
' curriculum subject, a teacher's active date span, the offer-turno ids a teacher holds, the sets
' of teacher ids counted as in service, a name list of a school's teachers for a year, and whether
' a class secretary may be removed from a turno. Each method builds a SubSonic query over
' BriteRix.DAL tables and reads the first table of the result. Some methods instead append raw SQL
' text to a built SELECT and run it with named parameters through SQL.Q against
' BdItem.Profissional. Most queries share one join chain: offer turno to offer curricular, then
' either to class or through distribution to curriculum matrix and subject. Names come from the
' EnsinoBasico.UtilService lookups keyed by id, and the class declares no fields, so calls do not
' depend on each other.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports TalroZo.DALDTOs

Namespace GLOBAL_.Profissional
    Public Class ProfissionalProfessoresService

#Region "LISTA ALUNOS POR TURMA DISCIPLINA PROFESSOR"

        ''' <summary>
        ''' Returns one DTO per distinct combination of enrolment line and offer turno for the class
        ''' and curriculum matrix, so a student enrolled in two turnos of the subject appears twice.
        ''' idsOfertasTurno must not be Nothing.
        ''' </summary>
        Public Shared Function DaListaAlunosTurmaDisciplina(idTurma As Integer, idMAtrizCurricular As Integer, idsOfertasTurno As List(Of Integer)) As List(Of DTOAlunosDaDisciplinaDoProfessor)

            ' Zero and negative ids are dropped, so a list holding only such values means no turno
            ' filter is applied.
            Dim aa = idsOfertasTurno.FindAll(Function(x) x > 0)
            Dim res As New List(Of DTOAlunosDaDisciplinaDoProfessor)

            ' Grouping by every selected column makes the query return distinct rows. The joins
            ' keep only turnos that have at least one enrolment line with a situation, so turnos
            ' with no students contribute nothing.
            Dim SQL As SubSonic.SqlQuery = BriteRix.DAL.DB.Select(
                New SubSonic.Aggregate(BriteRix.DAL.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.SituacaoMatricula.AbreviaturaColumn, "Situacao", SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy)
) _
                            .From(BriteRix.DAL.OfertaTurno.Schema) _
                            .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                            .InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                            .InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn) _
                            .InnerJoin(BriteRix.DAL.SituacaoMatricula.Pk_SituacaoMatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                            .Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).And(BriteRix.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(idMAtrizCurricular)

            ' The IN clause is added only when at least one positive id remains. Without this
            ' check an empty IN list would not form valid SQL, and skipping it widens the search
            ' to all turnos of the class and matrix.
            If aa.Any Then
                SQL.And(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).In(aa)
            End If

            Dim DT As DataTable = SQL.ExecuteDataSet().Tables(0)
            ' An empty result returns the empty list before any identity lookup is made.
            If DT.Rows.Count = 0 Then
                Return res
            End If

            ' All student identities are fetched in one lookup, using the distinct IDAluno values
            ' from the table.
            Dim dic As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(DT.Distinct("IDAluno"))
            For Each row As DataRow In DT.Rows

                Dim IDAluno As Integer = row.Try(Of Integer)("IDAluno", Nothing)
                ' Rows whose student is missing from the identity lookup are skipped silently. The
                ' output can therefore be shorter than the table.
                If dic.ContainsKey(IDAluno) = False Then
                    Continue For
                End If

                Dim current = dic.Item(IDAluno)
                ' The class number passed to the DTO is fixed at 0 here and is not read from the
                ' row.
                Dim numeroTurma = 0
                Dim horasLeccionadas = 1

                ' Ordinal, situation abbreviation and enrolment ids come from the row, and name
                ' and process number come from the identity lookup. The five trailing numeric
                ' arguments are always passed as zero.
                res.Add(New DTOAlunosDaDisciplinaDoProfessor(row.Try(Of Integer)("NumeroOrdem", Nothing),
                                                             IDAluno,
                                                             dic.Item(IDAluno).Nome,
                                                             numeroTurma,
                                                             row.Try("Situacao"),
                                                             current.NumeroProcesso,
                                                             row.Try(Of Integer)("IDMatricula", Nothing),
                                                             row.Try(Of Integer)("IDLinhaMatricula", Nothing),
                                                             0,
                                                             0,
                                                             0.0,
                                                             0,
                                                             0.0))
            Next

            Return res
        End Function

        ''' <summary>
        ''' Returns the earliest start and the latest end across the teacher's active turno
        ''' assignments for a class and subject. When idOfertaTurno is 0 or negative, the result
        ''' spans every turno of that subject in the class.
        ''' </summary>
        Public Shared Function DaDataInicioFimProfessorActivo(IDProfessor As Integer, IDDisciplina As Integer, IDTurma As Integer, idOfertaTurno As Integer) As Tuple(Of Date, Date)

            ' Min and Max are used without GROUP BY, so the query reduces every matching
            ' ProfessorTurno row to a single pair of dates. The subject is matched through the
            ' curriculum matrix's Fk_Disciplina.
            Dim SQL As SubSonic.SqlQuery = BriteRix.DAL.DB.Select(New SubSonic.Aggregate(BriteRix.DAL.ProfessorTurno.InicioColumn, "DataInicio", SubSonic.AggregateFunction.Min),
                                   New SubSonic.Aggregate(BriteRix.DAL.ProfessorTurno.FimColumn, "DataFim", SubSonic.AggregateFunction.Max)) _
               .From(BriteRix.DAL.ProfessorTurno.Schema) _
               .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
               .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
               .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
               .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
               .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
               .Where(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
               .And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsEqualTo(1) _
               .And(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
               .And(BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina)

            If idOfertaTurno > 0 Then
                SQL.And(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(idOfertaTurno)
            End If

            Dim DT = SQL.ExecuteDataSet().Tables(0)
            ' With no row, both dates are today's date at midnight. The Try fallbacks below
            ' instead use Date.Now, which keeps the time of day.
            If DT.Rows.Count = 0 Then
                Return Tuple.Create(Date.Now.Date, Date.Now.Date)
            End If

            ' Only the first row is read, which fits the single row an ungrouped aggregate
            ' produces.
            Return (Tuple.Create(DT.Rows(0).Try(Of Date)("DataInicio", Date.Now), DT.Rows(0).Try(Of Date)("DataFim", Date.Now)))

        End Function

        ''' <summary>
        ''' Lists the offer-turno ids linked to the teacher inside one curriculum matrix. The query
        ''' does not check the Activo flag or the school year.
        ''' </summary>
        Public Shared Function DaListaPksOfertaTurnoProf(pkProfessor As Integer, pkMatrizCurricular As Integer) As List(Of Integer)

            ' The join starts at MatrizCurricular and walks down through distribution, offer
            ' curricular and offer turno to ProfessorTurno. GroupBy together with Distinct gives
            ' each turno id once.
            Dim values As List(Of Integer) = (BriteRix.DAL.DB.Select(New SubSonic.Aggregate(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, "Fk_OfertaTurno", SubSonic.AggregateFunction.GroupBy)) _
                              .From(BriteRix.DAL.MatrizCurricular.Schema) _
                              .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn, BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn) _
                              .InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn) _
                              .InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                              .InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                              .Where(BriteRix.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(pkMatrizCurricular) _
                              .And(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
            ) _
                               .ExecuteDataSet().Tables(0) _
                               .Distinct("Fk_OfertaTurno")

            Return values
        End Function

        ''' <summary>
        ''' Merges two id lists: support teachers with an open support record from 1 September of
        ''' anoLetivo, and active teachers who hold a turno in a class of that year. The lists are
        ''' concatenated without removing duplicates, so a teacher found by both queries appears
        ''' twice.
        ''' </summary>
        Public Function DaPksProfessoresComServico(anoLetivo As Integer) As List(Of Integer)
            ' The support-record cut-off is 1 September of the given year. For anoLetivo 2023,
            ' records proposed from 1 September 2023 qualify.
            Dim dataMaxFichaAlunoApoio = New DateTime(anoLetivo, 9, 1)
            Dim Proftodosentesdehoje As List(Of Integer)
            ' Dates are passed as zero-padded day/month/year strings, and TerminadoEm is compared
            ' with the current date and time.
            Proftodosentesdehoje = DataTables _
                    .Distinct(BriteRix.DAL.DB.Select("Distinct " & BriteRix.DAL.FichaAlunoApoio.Columns.Fk_ProfessorApoio & " AS Fk_Professor ").From(BriteRix.DAL.FichaAlunoApoio.Schema) _
                    .Where(BriteRix.DAL.FichaAlunoApoio.Columns.PropostoEm).IsGreaterThanOrEqualTo(Dates.To_ddmmyyyy_ZeroPadded(dataMaxFichaAlunoApoio)) _
                    .AndExpression(BriteRix.DAL.FichaAlunoApoio.Columns.TerminadoEm).IsNull _
                    .Or(BriteRix.DAL.FichaAlunoApoio.Columns.TerminadoEm).IsGreaterThanOrEqualTo(Dates.To_ddmmyyyy_ZeroPadded(DateTime.Now)) _
                    .ExecuteDataSet().Tables(0), "FK_Professor").ToList()

            Dim proftodosentes As List(Of Integer)
            ' The join from Matricula through LinhaMatricula keeps only turnos that have at least
            ' one enrolled student. A teacher whose turno has no enrolments is therefore not
            ' listed.
            proftodosentes = DataTables.Distinct(
                    BriteRix.DAL.DB.Select("Distinct " & BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor) _
                    .From(BriteRix.DAL.Matricula.Schema) _
                    .InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn) _
                    .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
                    .InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                    .Where(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                    .And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .ExecuteDataSet().Tables(0), BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).ToList()
            ' The second list is appended to the first, and that first list is what the method
            ' returns.
            Proftodosentesdehoje.AddRange(proftodosentes)
            Return Proftodosentesdehoje
        End Function

        ''' <summary>
        ''' Builds the ids of teachers in service for the current school year from three sources in
        ''' order: turno assignments, course directors not already found, and support teachers with
        ''' open records.
        ''' </summary>
        Public Shared Function DaListaPKSProfessoresComServico() As List(Of Integer)

            ' The school year starts on 1 September. On a day in March the start is 1 September of
            ' the previous year, and on a day in October it is 1 September of the current year.
            Dim dataInicio As DateTime = New DateTime(DateTime.Now.Year, 9, 1)
            If DateTime.Now < New DateTime(DateTime.Now.Year, 9, 1) Then
                dataInicio = New DateTime(DateTime.Now.Year - 1, 9, 1)
            End If

            ' Only the SELECT and FROM parts are built by SubSonic. The WHERE and GROUP BY text is
            ' appended as a raw string below.
            Dim sqlTurnosProfessores = BriteRix.DAL.DB.Select(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor & " As 'IDProfessor'").From(BriteRix.DAL.ProfessorTurno.Schema).BuildSqlStatement

            ' A turno counts when its end is not yet past and its start falls on or after the
            ' school-year start. Turnos that began before 1 September are excluded even if they
            ' are still running.
            sqlTurnosProfessores = sqlTurnosProfessores & " Where " & BriteRix.DAL.ProfessorTurno.Columns.Fim & ">= @DateNow " & " And " & BriteRix.DAL.ProfessorTurno.Columns.Inicio & " >= @dataInicio Group by " & BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor

            ' Both dates go in as parameters formatted by Dates.ToSqlDate, not as text joined into
            ' the SQL string.
            Dim dtTurnosProfessores As DataTable = SQL.Q(BdItem.Profissional, sqlTurnosProfessores,
                                                        SQL.Parameter(Of String)("DateNow", Dates.ToSqlDate(System.DateTime.Now)),
                                                        SQL.Parameter(Of String)("dataInicio", Dates.ToSqlDate(dataInicio)))
            Dim idsProfessores As New List(Of Integer)
            idsProfessores.AddRange(dtTurnosProfessores.Distinct("IDProfessor"))

            ' Course directors are read from the classes whose AnoLectivo equals the calendar year
            ' in which the school year started.
            Dim sqlDTDirCurso = BriteRix.DAL.DB.Select(New SubSonic.Aggregate(BriteRix.DAL.Turma.Fk_ProfessorDirectorCursoColumn, "IDProfessor", SubSonic.AggregateFunction.GroupBy)).
                        From(BriteRix.DAL.Turma.Schema).
                        Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(dataInicio.Year)
            ' Teachers already found are excluded with NOT IN, so the first two sources do not
            ' overlap. The clause is skipped when the list is empty, because an empty NOT IN list
            ' would not form valid SQL.
            If idsProfessores.Any Then
                sqlDTDirCurso.And(BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorCurso).NotIn(idsProfessores)
            End If
            Dim dtDirCurso As DataTable = sqlDTDirCurso.ExecuteDataSet().Tables(0)

            idsProfessores.AddRange(dtDirCurso.Distinct("IDProfessor"))

            ' The same variable is reused to build the support-teacher query. Here the parentheses
            ' in the appended text keep the OR limited to the two TerminadoEm conditions.
            sqlTurnosProfessores = BriteRix.DAL.DB.Select("Distinct " & BriteRix.DAL.FichaAlunoApoio.Columns.Fk_ProfessorApoio & " AS Fk_Professor ").From(BriteRix.DAL.FichaAlunoApoio.Schema).BuildSqlStatement

            sqlTurnosProfessores = sqlTurnosProfessores & " Where " & BriteRix.DAL.FichaAlunoApoio.Columns.PropostoEm & ">= @dataInicio And ( " & BriteRix.DAL.FichaAlunoApoio.Columns.TerminadoEm & " IS null " & " or " & BriteRix.DAL.FichaAlunoApoio.Columns.TerminadoEm & ">= @DateNow)"

            Dim dtProfessoresApoio As DataTable = SQL.Q(BdItem.Profissional, sqlTurnosProfessores,
                                                        SQL.Parameter(Of String)("DateNow", Dates.ToSqlDate(System.DateTime.Now)),
                                                        SQL.Parameter(Of String)("dataInicio", Dates.ToSqlDate(dataInicio)))
            ' Support teachers are appended without being checked against the earlier ids, so a
            ' teacher can appear more than once in the result.
            idsProfessores.AddRange(dtProfessoresApoio.Distinct("Fk_Professor"))
            Return idsProfessores
        End Function

        ''' <summary>
        ''' Maps teacher id to name for teachers holding a turno in any class of the school year
        ''' within the school's grouping. When apenasAtivosNaTurma is False, inactive assignments
        ''' are included.
        ''' </summary>
        Public Function getListaProfessores(anoLectivo As Integer, idescola As Integer, Optional apenasAtivosNaTurma As Boolean = True) As Dictionary(Of Integer, String)

            Dim dic As New Dictionary(Of Integer, String)


            ' The school id is expanded to every grouping id that EscolaService returns for it,
            ' and the classes are matched against that set.
            Dim agrupamentoIDs As IEnumerable(Of Integer) = (New EscolaService).DaListaEscolasAgrupamento(idescola).Select(Function(x) x.PK_EscolaAgrupamento)

            Dim fkprofessores As New List(Of Integer)

            Dim sqlTurnosProfessores As SubSonic.SqlQuery = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor & " Fk_Professor").From(BriteRix.DAL.ProfessorTurno.Schema) _
                                                            .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
                                                            .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                                            .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
                                                            .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                                            .And(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento).In(agrupamentoIDs)
            ' Assignments count as active when Activo is anything other than 0.
            If apenasAtivosNaTurma Then
                sqlTurnosProfessores.And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0)
            End If

            fkprofessores.AddRange(sqlTurnosProfessores.ExecuteDataSet.Tables(0).Distinct("Fk_Professor"))

            ' Names come from DaIdentProfs. Ids it does not return are left out of the dictionary,
            ' and the remaining entries are inserted in name order.
            For Each kvp In EnsinoBasico.UtilService.DaIdentProfs(fkprofessores.ToList).OrderBy(Function(x) x.Value.Nome)
                dic(kvp.Key) = kvp.Value.Nome
            Next

            Return dic
        End Function


        ''' <summary>
        ''' função  verifica  se  existe  outra  profs  associada   
        ''' </summary>
        ''' <param name="IDTurma"></param>
        ''' <param name="IDProfessor"></param>
        ''' <returns>true   se  poder  eliminar</returns>
        Public Shared Function VerificaPodeApagarProfessorDaDisciplina_Secretario(IDTurma As Integer, IDProfessor As Integer, IDProfessorTurno As Integer) As Boolean

            ' The class record is loaded only to read its secretary teacher.
            Dim TurmaObj = New BriteRix.DAL.Turma(IDTurma)

            ' A teacher who is not the class secretary may always be removed, and no query is run.
            If TurmaObj.Fk_ProfessorSecretario <> IDProfessor Then
                Return True
            End If

            ' The raw SQL uses a nested join: Turma is joined to OfertaCurricular first, then to
            ' ProfessorTurno through the secretary column and to OfertaTurno through the offer
            ' curricular. Only turnos held by this class's secretary are counted.
            Dim sqlTexto = ""
            sqlTexto &= "SELECT " & BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn.QualifiedName & ", " & BriteRix.DAL.Turma.Fk_ProfessorSecretarioColumn.QualifiedName & " "
            sqlTexto &= "FROM " & BriteRix.DAL.Tables.ProfessorTurno & " INNER JOIN "
            sqlTexto &= BriteRix.DAL.Tables.OfertaTurno & " ON " & BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn.QualifiedName & " = " & BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
            sqlTexto &= BriteRix.DAL.Tables.Turma & " INNER JOIN "
            ' The second ON clause belongs to the Turma and OfertaCurricular join block. It
            ' requires the turno's professor to be the secretary, and the turno's offer curricular
            ' to be one of this class's.
            sqlTexto &= BriteRix.DAL.Tables.OfertaCurricular & " ON " & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = " & BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " ON " & BriteRix.DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " = " & BriteRix.DAL.Turma.Fk_ProfessorSecretarioColumn.QualifiedName & " AND "
            sqlTexto &= BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " "
            sqlTexto &= "WHERE (" & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = @IDTurma) AND (" & BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn.QualifiedName & " <> @IDProfessorTurno) "

            ' The turno being removed is excluded by its IDProfessorTurno.
            Dim DT = SQL.Q(BdItem.Profissional, sqlTexto, SQL.Parameter(Of Integer)("IDTurma", IDTurma), SQL.Parameter(Of Integer)("IDProfessorTurno", IDProfessorTurno))

            ' Removal is allowed only if the secretary keeps another turno in the class. For
            ' example, a secretary with two turnos there gives one row and True, while a secretary
            ' with only this turno gives no rows and False.
            Return DT.Rows.Count >= 1

        End Function
#End Region

    End Class
End Namespace
