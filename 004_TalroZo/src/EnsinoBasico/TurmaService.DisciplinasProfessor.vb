' Reads class and timetable data for the TurmaService partial class: which subjects are taught in
' a school year and at which levels, how many minutes a teaching period lasts, lists of classes
' for a course, school or migration, the subjects a teacher teaches in a class, and which teachers
' were assigned in a date range. Most methods use SubSonic to build a select across Curso,
' MatrizCurricular, OfertaCurricular, OfertaTurno, OfertaProfessor and Disciplina, run it into a
' DataTable, and then reduce it to distinct IDs or to typed lists. When a query needs raw SQL
' conditions such as GETDATE or ISNULL, the builder produces only the FROM/JOIN text. A WHERE
' clause with named parameters is then appended and the query runs through Q on BdItem.DEFAULT.
' The short overloads load missing context, such as director status, the Turma row or the school
' year for a date range, and then delegate to the fuller form.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports SubSonic
Imports ServiceStack.Text
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DataStructRegular
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class TurmaService

        ''' <summary>
        ''' Maps subject ID to full name for subjects offered in classes of the given school year
        ''' whose course belongs to one of the given teaching levels. DISTINCT makes a subject
        ''' offered in several classes appear only once, and the result is sorted by name.
        ''' </summary>
        Public Function DaListaDisciplinasLeccionadasNoAnoLectivoENiveisEnsino(anoLectivo As Integer, pkNiveisEnsino As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Using dt = DB.Select("DISTINCT " & Disciplina.Pk_DisciplinaColumn.QualifiedName & " PK_Disciplina", Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina").
                       From(Curso.Schema).
                       InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn).
                       InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                       InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                       InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                       Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Curso.Columns.Fk_NivelEnsino).In(pkNiveisEnsino).
                       OrderAsc(Disciplina.Columns.NomeExtenso).ExecuteDataSet.Tables(0)
                ' The key and value names passed here must match the aliases given in the select
                ' above.
                Return dt.ToDictionary("PK_Disciplina", "Disciplina")
            End Using
        End Function

        ''' <summary>
        ''' Loads the class to get its DadosExtra configuration and its Fk_Ano, then uses the rules
        ''' of the overload below.
        ''' </summary>
        Public Function DaMinutosCadaTempoLectivo(pkTurma As Integer) As Integer
            Dim svDadosExtra = New DadosExtraTurmaService()
            Dim turma = New Turma(pkTurma)
            Return DaMinutosCadaTempoLectivo(svDadosExtra.Get(Of ConfigTurmaSumario)(turma.DadosExtra), turma.Fk_Ano)
        End Function

        ''' <summary>
        ''' A positive per-class setting wins. Zero or a negative value falls back to the default
        ''' for the level of the class's school year. For example, MinutosTempoLectivo = 50 returns
        ''' 50, while 0 returns the level default.
        ''' </summary>
        Public Function DaMinutosCadaTempoLectivo(conf As ConfigTurmaSumario, fkAno As Integer) As Integer
            If conf.MinutosTempoLectivo > 0 Then
                Return conf.MinutosTempoLectivo
            End If
            Dim nomeAno As New DALIDENT.NomeAnoEscolar(fkAno)
            Dim svUtils = New UtilService()
            Return svUtils.GetDefaultMinutesToTeachingTimeByLevel(nomeAno.Fk_NivelEnsino)
        End Function

        ''' <summary>
        ''' Level-wide figure. It finds every NomeAnoEscolar of the level, then the classes in those
        ''' years for the school year, and collects each class's configured minutes. GetMax then
        ''' combines these with the level default. Unlike the single-class overload, the
        ''' configuration here is fetched by class ID.
        ''' </summary>
        Public Function DaMinutosCadaTempoLectivo(pkNivelEnsino As Integer, anoLectivo As Integer) As Integer
            Dim listaAnosCorrespondeteAoNivelEnsino = New DALIDENT.NomeAnoEscolarCollection().Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino,
                                                                                              pkNivelEnsino).Load()
            Using dtListaTurmas = DB.Select(Turma.Columns.Pk_Turma &
                " TurmaId").From(Turma.Schema).Where(Turma.Columns.Fk_Ano).In(listaAnosCorrespondeteAoNivelEnsino.Select(Function(x) x.Pk_NomeAnoEscolar)).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)
                Dim svUtils = New UtilService()
                Dim minDefaultParaProfessores = svUtils.GetDefaultMinutesToTeachingTimeByLevel(pkNivelEnsino)
                Dim svDadosExtra = New DadosExtraTurmaService()
                Dim minPorTurmas As New List(Of Integer)()
                ' Distinct collapses repeated class IDs so each class's configuration is read
                ' once.
                For Each pkTurma In dtListaTurmas.Distinct("TurmaId")
                    minPorTurmas.Add(svDadosExtra.Get(Of ConfigTurmaSumario)(pkTurma).MinutosTempoLectivo)
                Next
                Return minPorTurmas.GetMax(minDefaultParaProfessores)
            End Using
        End Function

        ''' <summary>
        ''' Classes that hold at least one curricular offer from a matrix of the course in that
        ''' school year. The join yields one row per offer, so IDs are de-duplicated before building
        ''' the DTOs.
        ''' </summary>
        Public Function DaListaTurmasDumCurso(pkCurso As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Using dtIDsTurmas = DB.Select(Turma.Columns.Pk_Turma &
                                          " Pk_Turma").From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso).ExecuteDataSet.Tables(0)
                Return Get_ListaTurmas(dtIDsTurmas.Distinct("Pk_Turma"), 1)
            End Using
        End Function

        ''' <summary>
        ''' Counts enrolments in the class with EnsinoArtisticoIntegrado set and nonzero. A NULL and
        ''' a 0 both mean the student is not in integrated arts teaching.
        ''' </summary>
        Public Function VerificaSeTurmaTemAlunosNoEnsinoArticuladoIntegrado(pkTurma As Integer) As Boolean
            Using dtIDAluno = DB.Select(Matricula.Columns.Pk_Matricula).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).And(Matricula.Columns.EnsinoArtisticoIntegrado).IsNotEqualTo(0).And(Matricula.Columns.EnsinoArtisticoIntegrado).IsNotNull.ExecuteDataSet.Tables(0)
                Return dtIDAluno.Rows.Count > 0
            End Using
        End Function

        ''' <summary>
        ''' Class directors are not filtered by teacher, so this checks director status first and
        ''' then delegates.
        ''' </summary>
        Public Function GetDisciplinasDaTurmaEProf(pkTurma As Integer, pkProfessor As Integer) As List(Of DisciplinaTurma)

            Dim svTurmaServiceNovoLayout = New TurmaServiceNovoLayout()
            Dim isDT As Boolean = svTurmaServiceNovoLayout.VerificaDirectorTumaDaTurma(pkTurma, pkProfessor)
            Return GetDisciplinasDaTurmaEProf(pkTurma, pkProfessor, isDT)

        End Function

        ''' <summary>
        ''' Keeps the date filter on, so only assignments covering the current moment count.
        ''' </summary>
        Public Function GetDisciplinasDaTurmaEProf(pkTurma As Integer, pkProfessor As Integer, isDT As Boolean) As List(Of DisciplinaTurma)
            Return GetDisciplinasDaTurmaEProf(pkTurma, pkProfessor, isDT, True)
        End Function

        ''' <summary>
        ''' Disciplina, MatrizCurricular, OfertaCurricular and OfertaTurno are inner-joined.
        ''' OfertaProfessor and the secondary-type correspondence are left-joined, so shifts with no
        ''' teacher or no subject type still appear when no teacher filter is added below.
        ''' </summary>
        Public Function GetDisciplinasDaTurmaEProf(pkTurma As Integer, pkProfessor As Integer, isDT As Boolean, Optional entreDatasOfertaProfessor As Boolean = True) As List(Of DisciplinaTurma)

            Dim svTurmaServiceNovoLayout = New TurmaServiceNovoLayout()

            Dim sq = DB.Select("DISTINCT " & Disciplina.Pk_DisciplinaColumn.QualifiedName & " PK_Disciplina", MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " PK_GrupoOpcaoDisciplinar", OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " PK_OfertaCurricular", OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " PK_OfertaTurno", Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina", OfertaTurno.NumeroColumn.QualifiedName & " Turno", CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " PK_TipoDisciplina", MatrizCurricular.OrdemColumn.QualifiedName).
               From(Disciplina.Schema).
               InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
               InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
               InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
               LeftOuterJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
               LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
               BuildSqlStatement() & " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma "

            ' Non-directors see only shifts where this teacher has an assignment. The condition on
            ' an OfertaProfessor column discards the rows the left join added without a teacher.
            ' Directors get every shift of the class.
            If Not isDT Then
                sq = sq & " AND " & OfertaProfessor.Fk_ProfessorColumn.QualifiedName & " = @pkProfessor "
                If entreDatasOfertaProfessor Then
                    ' Keeps only assignments whose Inicio and Fim bracket the database server's
                    ' current date and time.
                    sq = sq & " AND " & OfertaProfessor.InicioColumn.QualifiedName & " <= GETDATE() AND " & OfertaProfessor.FimColumn.QualifiedName & " >= GETDATE()"
                End If
            End If

            ' Sorts by the matrix display order, then by shift number within each subject.
            sq = sq & " ORDER BY " & String.Join(", ", MatrizCurricular.OrdemColumn.QualifiedName, OfertaTurno.NumeroColumn.QualifiedName)

            ' pkProfessor is always bound, even when the SQL text has no @pkProfessor because the
            ' caller is a director.
            Using dt = Q(BdItem.DEFAULT, sq, Parameter("pkTurma", pkTurma), Parameter("pkProfessor", pkProfessor))

                ' ToTypedList fills DisciplinaTurma properties from the column aliases chosen in
                ' the select.
                Dim list As List(Of DisciplinaTurma) = UtilService.ToTypedList(Of DisciplinaTurma)(dt)

                For Each d In list
                    ' Adds the option-group suffix produced by ConstroiGrupoOpcaoDisciplinar to
                    ' the display name.
                    d.Disciplina &= UtilService.ConstroiGrupoOpcaoDisciplinar(d.PK_GrupoOpcaoDisciplinar, False)
                    ' When another row from a different curricular offer has the same subject,
                    ' option group and type, the shift number is appended to tell them apart. For
                    ' example, two Math offers in shift 1 and shift 2 become "Math (T1)" and "Math
                    ' (T2)". Several shifts of the same offer are not marked by this check.
                    If list.Exists(Function(x) x.PK_OfertaCurricular <> d.PK_OfertaCurricular AndAlso x.PK_Disciplina = d.PK_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = d.PK_GrupoOpcaoDisciplinar AndAlso x.PK_TipoDisciplina = d.PK_TipoDisciplina) Then
                        d.Disciplina &= " (T{0})".FormatWith(d.Turno)
                    End If
                Next

                Return list

            End Using
        End Function

        ''' <summary>
        ''' Converts the date range into a school year and delegates.
        ''' </summary>
        Public Function DaListaIdsTurmasCEF(dataInicio As Date, dataTermo As Date) As List(Of Integer)
            Dim sv As New AnoLectivoService()
            Return DaListaIdsTurmasCEF(sv.DaAnoLectivoEntreDatas(dataInicio, dataTermo))
        End Function

        Public Function DaListaIdsTurmasCEF(anoLectivo As Integer) As List(Of Integer)

            Dim svUtils As New UtilService()
            ' IDs of the school years (Ano) that belong to the CEF teaching level.
            Dim listaAnosNCEF As List(Of Integer) = svUtils.GetPKsAnosNiveisEscolares(NivelEnsino.CEF)

            ' Classes of the given school year whose year is one of the CEF years. Distinct
            ' removes repeated IDs.
            Using dt = DB.Select(Turma.Columns.Pk_Turma & " PK").From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In(listaAnosNCEF).ExecuteDataSet.Tables(0)
                Return dt.Distinct("PK")
            End Using
        End Function

        ''' <summary>
        ''' Every class of the given school in the given school year, turned into DTOs.
        ''' </summary>
        Public Function DaListaTurmasAgrupamento(pkEscolaAgrupamento As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Using dtIDsTurmas = DB.Select(Turma.Columns.Pk_Turma &
                                          " Pk_Turma").From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento).ExecuteDataSet.Tables(0)
                Return Get_ListaTurmas(dtIDsTurmas.Distinct("Pk_Turma"), 1)
            End Using
        End Function

        ''' <summary>
        ''' Counts by building the full DTO list for migrated classes.
        ''' </summary>
        Public Function ListarNumeroTurmasMigradasPara(anoLectivo As Integer) As Integer
            Return ListarTurmasMigradasPara(anoLectivo).Count
        End Function

        ''' <summary>
        ''' Classes flagged MigrouTurmaParaNovoAno (nonzero) for the school year, selected in order
        ''' of year and then designation.
        ''' </summary>
        Public Function ListarTurmasMigradasPara(anoLectivo As Integer) As List(Of DTOTurmas)
            Using dtIDsTurmas = DB.Select(Turma.Columns.Pk_Turma &
                                          " Pk_Turma").From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.MigrouTurmaParaNovoAno).IsNotEqualTo(0).OrderAsc(Turma.Columns.Fk_Ano).OrderAsc(Turma.Columns.Designacao).ExecuteDataSet.Tables(0)
                Return Get_ListaTurmas(dtIDsTurmas.Distinct("Pk_Turma"), 1)
            End Using
        End Function

        ''' <summary>
        ''' A class counts as already present when one exists with the same school year, year and
        ''' designation. ExecuteSingle yields Nothing when no row matches.
        ''' </summary>
        Public Function VerificaTurmaJaMigrada(anoLectivo As Integer, idAno As Integer, designacao As String) As Boolean
            Dim t = DB.Select().From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).IsEqualTo(idAno).And(Turma.Columns.Designacao).IsEqualTo(designacao).ExecuteSingle(Of Turma)
            Return Not t Is Nothing
        End Function

        ''' <summary>
        ''' Loads the class row, overwrites only the migration flag and saves it back.
        ''' </summary>
        Public Sub GuardaAlteracaoNaMigracao(idTurma As Integer, state As Boolean)
            Dim t As New Turma(idTurma)
            t.MigrouTurmaParaNovoAno = state
            t.Save()
        End Sub

        ''' <summary>
        ''' Shift IDs of the curricular offer that links the given matrix to the given class.
        ''' </summary>
        Public Function DaListaOfertasTurnoPorIDMatrizIDTurma(idMatriz As Integer, idTurma As Integer) As List(Of Integer)
            Return DB.Select.From(OfertaTurno.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0).Distinct(OfertaTurno.Columns.Pk_OfertaTurno)
        End Function

        ''' <summary>
        ''' Returns 0 when the class has no offer for the subject. When several offers match, for
        ''' example one per option group, only the first distinct ID is returned.
        ''' </summary>
        Public Shared Function GetIDOfertaCurricularPorIDTurmaIDDisciplina(idTurma As Integer, idDisciplina As Integer) As Integer
            Dim dt = DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular).From(OfertaCurricular.Schema).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).ExecuteDataSet.Tables(0)
            If dt.Rows.Count = 0 Then Return 0
            Return (From o In dt.Distinct(OfertaCurricular.Columns.Pk_OfertaCurricular)).FirstOrDefault
        End Function

        ''' <summary>
        ''' Teachers with an active assignment in the class that overlaps the range: it starts on or
        ''' before dataTermo and ends on or after dataInicio. For example, an assignment from 1 to
        ''' 31 March matches a range of 15 March to 10 April. ISNULL makes a NULL Activo count as
        ''' inactive. dataTermo is cut to its date, while dataInicio is passed as given.
        ''' </summary>
        Public Function ListarIDProfessorComActivdadeEntreNaTurma(dataInicio As Date, dataTermo As Date, pkTurma As Integer) As List(Of Integer)
            Using dtProf = Q(BdItem.DEFAULT, DB.Select(OfertaProfessor.Columns.Fk_Professor).From(OfertaProfessor.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement & " WHERE ISNULL(" & OfertaProfessor.Columns.Activo & ", 0) <> 0 AND " & OfertaProfessor.Columns.Inicio & " <= @dataTermo  AND " & OfertaProfessor.Columns.Fim & " >= @dataInicio  AND " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma ", Parameter("pkTurma", pkTurma), Parameter("dataTermo", dataTermo.Date), Parameter("dataInicio", dataInicio))
                Return dtProf.Distinct(OfertaProfessor.Columns.Fk_Professor)
            End Using
        End Function

        ''' <summary>
        ''' Lists the curricular offers of the class that have at least one active teacher
        ''' assignment, with their name and show-on-grade-sheet flag. GROUP BY folds the extra rows
        ''' from multiple shifts or teachers into one row per offer.
        ''' </summary>
        Public Shared Function DaDisciplinasDaTurmasMostraOuNao(idTurma As Integer) As List(Of DisciplinasTurmas)
            Dim disciplinas As New List(Of DisciplinasTurmas)
            Dim sql = DB.Select("DISTINCT " & OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular ",
                          Disciplina.Columns.NomeExtenso & " Disciplina ",
                          MatrizCurricular.Columns.MostraDisciplinaNaPauta & " AS MostraNaPauta",
                          MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName,
                          MatrizCurricular.CategoriaColumn.QualifiedName).From(OfertaCurricular.Schema).
                          InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                          InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                          InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                          InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement &
                          " Where " & OfertaCurricular.Columns.Fk_Turma & " = @idTurma  And " & OfertaProfessor.Columns.Activo & " <>  0 " &
                          " Group by " & OfertaCurricular.Columns.Pk_OfertaCurricular & ", " & Disciplina.Columns.NomeExtenso & ", " & MatrizCurricular.Columns.MostraDisciplinaNaPauta & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & MatrizCurricular.Columns.Categoria
            Dim disc = Q(BdItem.DEFAULT, sql, Parameter("idTurma", idTurma))

            For Each row As System.Data.DataRow In disc.Rows
                Dim str = row.Try("Disciplina", "")
                Dim pko = row.Try("Pk_OfertaCurricular", 0)
                Dim pkOpt = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
                ' Only subjects in an option group are checked for name clashes. Other subjects
                ' keep their plain name.
                If (pkOpt > 0) Then
                    ' DataTable.Select looks for another offer with the same subject name. The
                    ' name is escaped because it is embedded in a quoted filter expression.
                    Dim duplicado = disc.Select("Disciplina = '" & str.EscapeToSql & "' AND Pk_OfertaCurricular <> " & pko & " ")
                    If (Not duplicado Is Nothing AndAlso duplicado.Count > 0) Then
                        ' Tells clashing option subjects apart by their Categoria. For example,
                        ' two offers named "Arts" become "Arts (A)" and "Arts (B)".
                        str &= " (" + row.Try("Categoria", "") + ")"
                    End If
                End If
                ' A missing or null MostraNaPauta is read as False.
                disciplinas.Add(New DisciplinasTurmas With {.IDOferta = pko, .Nome = str, .MostraNaImpressao = row.Try("MostraNaPauta", False)})
            Next

            Return disciplinas

        End Function

        ''' <summary>
        ''' Teacher assignments for one class, subject, option group and shift number. Each gives
        ''' the teacher ID and the start and end of the assignment, and they are filled by
        ''' ExecuteTypedList through the aliases ProfessorId, DataInicio and DataTermo.
        ''' </summary>
        Public Function ListarProfessoresDaDisciplinaDaTurma(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of ActividadeLectivaProfessor)

            Dim list = DB.Select(OfertaProfessor.Columns.Fk_Professor & " ProfessorId", OfertaProfessor.Columns.Inicio & " DataInicio", OfertaProfessor.Columns.Fim & " DataTermo").
                From(OfertaProfessor.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(turmaId).
                And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(disciplinaId).
                And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(grupoOpcaoDisciplinarId).
                And(OfertaTurno.Columns.Numero).IsEqualTo(turno).ExecuteTypedList(Of ActividadeLectivaProfessor)()

            ' Drops the time of day so callers compare start and end as whole days.
            list.ForEach(Sub(a)
                             a.DataInicio = a.DataInicio.Date
                             a.DataTermo = a.DataTermo.Date
                         End Sub)

            Return list

        End Function

    End Class
End Namespace
