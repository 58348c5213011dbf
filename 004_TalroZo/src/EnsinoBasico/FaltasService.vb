' Records and queries student absences (faltas) for basic education. It turns absence counts into
' percentages, finds who missed a class's first lesson of a day, lists a student's absences across
' enrolment lines, and counts or groups absences by slot, day, subject and type. Each query
' follows the same path: SubSonic builds a SELECT with joins from MatriculaFaltum through
' LinhaMatricula to Matricula or to the OfertaTurno → OfertaCurricular → MatrizCurricular chain,
' hand-written WHERE/HAVING text is appended, and the helper Q runs it with named parameters. Rows
' are read back by column alias through r.Try with fallback defaults, so aliases and read names
' must match.
Imports TalroZo.DALDTOs

Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DotNet.Utils
Imports MilaLia.Utilizadores
Imports SubSonic
Imports System.Data.Common
Imports SubSonic.Constants
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString

Namespace EnsinoBasico
Partial Public Class FaltasService
    Private _LastError As String = ""


    Public Shared Function ListarPercentagem(faltasDadas As Integer,
                                             maximoFaltas As Integer) As Double
        ' faltasDadas * 100 is integer arithmetic; the / operator then divides as Double. For
        ' example, 7 of 30 gives 700 / 30 = 23.33 and 1 of 8 gives 12.5. When maximoFaltas is 0
        ' the result is Infinity, or NaN if faltasDadas is also 0.
        Dim faltas As Double = ((faltasDadas * 100) / maximoFaltas)
        ' Rounds to a whole percentage with halves going up, so 12.5 becomes 13 instead of the
        ' banker's 12.
        Return Math.Round(faltas, 0, MidpointRounding.AwayFromZero)
    End Function

    Public Shared Function ListarPercentagem(faltasDisciplinares As Integer,
                                             faltasInjustificadas As Integer,
                                             faltasJustificadas As Integer,
                                             maximoFaltas As Integer) As Double
        ' Adds the three absence kinds into one total and uses the two-argument overload. For
        ' example, 2 + 3 + 1 = 6 absences against a maximum of 24 gives 25.
        Return ListarPercentagem(faltasDisciplinares + faltasInjustificadas + faltasJustificadas,
                                 maximoFaltas)
    End Function

    ''' <summary>
    ''' Gives read-only access to _LastError, which starts as an empty string.
    ''' </summary>
    Public ReadOnly Property LastError As String
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' retorna a lista de alunos que faltaram à primeira aula do primeiro
    ''' tempo lectivo de uma data associado à turma
    ''' </summary>
    ''' <param name="idTurma"></param>
    ''' <param name="dia"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DaListaDeAlunosTurmaComFaltaAPrimeiraAula(idTurma As Integer, dia As Date) As FaltasTurmaTempo

        ' objeto de resultados
        Dim res As New FaltasTurmaTempo
        ' dicionario de resultados
        Dim alunosFaltas As New Dictionary(Of Integer, String)

        ' buscar horario da turma
        Dim sHor As New HorariosService

        ' Fetches the class timetable for that single day in the regular teaching mode only.
        Dim oHorario As List(Of DTOHorario) = sHor.Get_HorarioTurma(idTurma, dia, dia, ModalidadeDeEnsino.Regular)
        ' The earliest entry by start time is treated as the first lesson. Its HoraInicio and
        ' HoraTermo are what absence rows must match exactly.
        Dim primeiraAula = (From x In oHorario Order By x.DataInicio() Ascending).FirstOrDefault()
        ' With no lesson that day, the result object is returned with none of its fields set.
        If (primeiraAula Is Nothing) Then
            Return res
        End If

        ' buscar todos alunos com falta à primeira
        ' aula do primeiro bloco lectivo da turma 
        Dim sqlQ As String = DB.Select(Matricula.Columns.Fk_Aluno) _
            .From(MatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .BuildSqlStatement() &
            " where " & Matricula.Columns.Fk_Turma & " = @idTurma " &
            " and " & MatriculaFaltum.Columns.DataFalta & " = @dia " &
            " and " & MatriculaFaltum.Columns.HoraInicio & " = @HoraInicio " &
            " and " & MatriculaFaltum.Columns.HoraTermo & " = @HoraTermo " &
            " and " & MatriculaFaltum.Columns.Fk_TipoFalta & " not in (2,5,6) "
        ' Absences are matched on class, date and the exact start and end strings of the first
        ' lesson, leaving out type ids 2, 5 and 6. Distinct removes repeats, so a student with
        ' several matching rows appears once.
        Dim fetch As List(Of Integer) = Q(BdItem.MilaLia_Basico, sqlQ,
                                          Parameter("idTurma", idTurma),
                                          Parameter("dia", dia.Date),
                                          Parameter("HoraInicio", primeiraAula.HoraInicio),
                                          Parameter("HoraTermo", primeiraAula.HoraTermo)).Distinct(Matricula.Columns.Fk_Aluno)

        ' The identity lookup is skipped when nobody matched, so the IN list is never empty.
        If fetch.Count > 0 Then
            ' The aluno keys collected above are matched against the identity table's primary key,
            ' and only the process number and name are read back.
            Dim dtAlunos As DataTable = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.NumeroProcesso, DALIDENT.IdentAluno.Columns.Nome) _
                .From(DALIDENT.IdentAluno.Schema) _
                .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(CType(fetch, IEnumerable)) _
                .ExecuteDataSet().Tables(0)

            For Each r As DataRow In dtAlunos.Rows
                Dim numProcesso As Integer = r.Try(DALIDENT.IdentAluno.Columns.NumeroProcesso, 0)
                Dim nomeAluno As String = r.Try(Of String)(DALIDENT.IdentAluno.Columns.Nome, "")
                ' Students with no process number or no name are left out, because the dictionary
                ' is keyed by process number and shows the name.
                If numProcesso = 0 OrElse nomeAluno = "" Then
                    Continue For
                End If
                ' adicionar aluno ao dicionário de faltas
                alunosFaltas(numProcesso) = nomeAluno
            Next
        End If

        res.Dia = dia
        res.HoraInicio = primeiraAula.HoraInicio
        res.HoraTermo = primeiraAula.HoraTermo
        res.ListaAlunosQueFaltaram = alunosFaltas

        Return res
    End Function


    ''' <summary>
    ''' Lists one enrolment line's absences. For CEF or Vocacional classes it can also include the
    ''' matching line from another year of the same course.
    ''' </summary>
    Public Function DaListaFaltasAluno(pkLinhaMatricula As Integer, agrupaOutroAnoCEF As Boolean) As List(Of DTOFaltasAluno)
        ' The value is used below as the aluno key that Get_PKTurma and
        ' Get_TurmaAndMatriculaDoutroAnoDoCursoCEFOuVOC expect.
        Dim pkAluno As Integer = New MatriculaService().DaIDMatriculaAlunoPelaLinhaMatricula(pkLinhaMatricula)
        ' Slot 0 is a placeholder for the other-year line. It stays 0 when there is no grouping,
        ' and the list overload filters zeros out, so only pkLinhaMatricula is queried then.
        Dim pkLinhasMatriculas As Integer() = {0, pkLinhaMatricula}
        If (agrupaOutroAnoCEF) Then
            'Pode retornar 2 ou mais linhas de matricula caso o aluno tenha 
            'este dado ano do cef em mais que um ano, o que pode acontecer
            'Por default sera retornado a matricula da disciplina mais antiga
            Dim pkTurma As Integer = New MatriculaService().Get_PKTurma(pkAluno)
            ' Returns a flag per NivelEnsino for the student's class. The indexer below expects
            ' both the CEF and Vocacional keys to be present.
            Dim anoTurma As Dictionary(Of NivelEnsino, Boolean) = New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)
            If (anoTurma(NivelEnsino.CEF) OrElse anoTurma(NivelEnsino.Vocacional)) Then
                Dim pksTurmasComOMesmoAnoDoCEF As List(Of Integer) = New TurmaService().Get_TurmaAndMatriculaDoutroAnoDoCursoCEFOuVOC(pkAluno)
                Dim sMatricula As New MatriculaService
                ' Item1 is the subject id and Item2 the optional-group id; together they pick the
                ' same subject's line in the other class.
                Dim disciplinaEGrupoOpcional As Tuple(Of Integer, Integer) = sMatricula.DaIDDisciplinaEIDGrupoOpcaoDisciplinarDaLinhaMatricula(pkLinhaMatricula)
                ' Uses the last class in the returned list, so that list must hold at least one
                ' entry.
                Dim linhaMatriculaMaisAntiga As Integer = sMatricula.DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pksTurmasComOMesmoAnoDoCEF.Last(), disciplinaEGrupoOpcional.Item1, disciplinaEGrupoOpcional.Item2)
                pkLinhasMatriculas(0) = linhaMatriculaMaisAntiga
            End If
        End If

        ' Sends both lines to the list overload, which merges their absences into one list ordered
        ' by date.
        Return DaListaFaltasAluno(pkLinhasMatriculas)
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="pkLinhaMatricula">Pode conter um ou mais pk's da linhamatricula</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DaListaFaltasAluno(pkLinhaMatricula As IEnumerable(Of Integer),
                                       Optional intervaloDatas As Tuple(Of Date, Date) = Nothing) As List(Of DTOFaltasAluno)
        ' Returned as-is, empty, when no usable enrolment line id is given.
        Dim oListaFaltas As New List(Of DTOFaltasAluno)

        Dim util As New UtilService

        ' Zero ids are placeholders: a list of only zeros returns no absences instead of building
        ' an empty IN clause.
        If Not pkLinhaMatricula.HasItems(Function(x) x <> 0) Then
            Return oListaFaltas
        End If

        ' Deferred filter, evaluated when BuildIN walks it to write the IN list.
        Dim linhasMatriculas = pkLinhaMatricula.Where(Function(x) x <> 0)

        Dim sqlQ As String
        ' Each column gets an alias, and the row reads below depend on those exact names. The
        ' inner joins up to MatrizCurricular drop any absence whose line lacks an offer or
        ' curriculum row.
        sqlQ = "SELECT DISTINCT " & MatriculaFaltum.Pk_MatriculaFaltaColumn.QualifiedName & " Pk_MatriculaFalta, " &
               MatriculaFaltum.DataFaltaColumn.QualifiedName & " DataFalta, " &
               LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula, " &
               MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " Fk_LinhaMatricula, " &
               MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " Fk_TipoFalta, " &
               MatriculaFaltum.HoraInicioColumn.QualifiedName & " HoraInicio, " &
               MatriculaFaltum.HoraTermoColumn.QualifiedName & " HoraTermo, " &
               MatriculaFaltum.Fk_MatrizModuloVocacionalColumn.QualifiedName & " FK_MatrizModuloVocacional" &
               " FROM " & Tables.MatriculaFaltum &
               " JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
               " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
               " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
               " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
               " WHERE " & LinhaMatricula.Columns.Pk_LinhaMatricula & " IN " & UtilService.BuildIN(linhasMatriculas, "")
        ' Starts as an empty parameter array, so the query runs without date parameters when no
        ' range is given.
        Dim parametersQ(-1) As SqlClient.SqlParameter
        If Not IsNothing(intervaloDatas) Then
            ' Adds the date-range condition only when both bounds are supplied. The parameters
            ' below carry dates only, with any time of day removed.
            sqlQ &= " AND " & util.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "inicio", "fim")
            parametersQ = {Parameter("inicio", intervaloDatas.Item1.Date),
                           Parameter("fim", intervaloDatas.Item2.Date)}
        End If
        ' Newest day first, and within a day the latest start time first.
        sqlQ &= " ORDER BY " & MatriculaFaltum.Columns.DataFalta & " DESC" _
             & ", " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " DESC"

        Using dt As DataTable = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQ, EmptyParam, parametersQ)
            ' Builds the absence-type lookup only for type ids that appear in this result, so each
            ' row's type below is found in it.
            Dim tipoFaltas = UtilService.HashTipoFalta(dt.Distinct("Fk_TipoFalta"))
            Dim pkFaltasJaInseridas As New List(Of Integer)
            For Each r As DataRow In dt.Rows
                Dim pkFalta As Integer = r.Try("Pk_MatriculaFalta", 0)
                ' Guards against the same absence key appearing twice, keeping the first row in
                ' date order.
                If (pkFaltasJaInseridas.Contains(pkFalta)) Then
                    Continue For
                End If
                pkFaltasJaInseridas.Add(pkFalta)

                Dim infoTipoFalta = tipoFaltas(r.Try("Fk_TipoFalta", 0))
                oListaFaltas.Add(New DTOFaltasAluno(
                                 pkFalta,
                                 r.Try("Fk_Matricula", 0),
                                 r.Try("Fk_TipoFalta", 0),
                                 r.Try(Of Date)("DataFalta", New Date(1900, 1, 1)).Date,
                                 infoTipoFalta.Descricao,
                                 infoTipoFalta.Letra,
                                 r.Try(Of String)("HoraInicio", ""),
                                 r.Try(Of String)("HoraTermo", ""),
                                 r.Try("Fk_LinhaMatricula", 0),
                                 r.Try("FK_MatrizModuloVocacional", 0)
                                ))
            Next
        End Using
        Return oListaFaltas
    End Function


    ''' <summary>
    ''' Counts an enrolment's absences of type ids 1 and 4 in one subject within a date range,
    ''' counted as distinct day and start-time slots.
    ''' </summary>
    Public Function DaTotalDiasFaltasAlunoDisciplina(pkMatricula As Integer,
                                                     dataInicio As Date,
                                                     dataFim As Date,
                                                     pkDisciplina As Integer) As Integer
        Dim util As New UtilService
        Dim sqlQ As String = DB.Select(MatriculaFaltum.Columns.DataFalta) _
            .From(MatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .BuildSqlStatement()
        ' BETWEEN includes both ends. GROUP BY on date plus start time means two records in the
        ' same slot count once. For example, one absence at 08:15 and one at 10:00 on the same day
        ' count as 2.
        sqlQ &= " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula" &
                        " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4)" &
                        " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina" &
                        " AND " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataFim" &
                        " GROUP BY " & MatriculaFaltum.Columns.DataFalta & ", " & MatriculaFaltum.Columns.HoraInicio
        Dim dt As DataTable = Q(SubsonicProviderHelpers.Basico, sqlQ,
                      Parameter("pkMatricula", pkMatricula),
                      Parameter("pkDisciplina", pkDisciplina),
                      Parameter("dataInicio", dataInicio.Date),
                      Parameter("dataFim", dataFim.Date))
        ' The number of groups is the result; the selected dates themselves are not used.
        Return dt.Rows.Count
    End Function


    ''' <summary>
    ''' Returns, for each enrolment, the absence records it has in one subject during one exact
    ''' lesson slot on one day.
    ''' </summary>
    Public Function DaListaFaltasDia(pksMatriculas As List(Of Integer),
                                     dia As Date,
                                     pkDisciplina As Integer,
                                     horainicio As String,
                                     horatermo As String) As Dictionary(Of Integer, List(Of DTOTipoFalta))
        Dim dicFaltas As New Dictionary(Of Integer, List(Of DTOTipoFalta))
        Dim util As New UtilService
        Dim sqlQ As String = DB.Select(MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta",
                                       LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula",
                                       MatriculaFaltum.Columns.Pk_MatriculaFalta & " Pk_MatriculaFalta",
                                       MatriculaFaltum.Columns.Fk_MatrizModuloVocacional & " FK_MatrizModuloVocacional") _
            .From(MatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .BuildSqlStatement()
        ' Slot matching uses exact equality on the start and end strings, so callers must pass
        ' them in the stored format.
        sqlQ &= " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(pksMatriculas, "") &
                " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina " &
                " AND " & util.SQLDateEqual(MatriculaFaltum.Columns.DataFalta, "@dia") &
                " AND " & MatriculaFaltum.Columns.HoraInicio & " = @horainicio" &
                " AND " & MatriculaFaltum.Columns.HoraTermo & " = @horatermo"
        Using dt As DataTable = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQ,
                                   Parameter("pkDisciplina", pkDisciplina),
                                   Parameter("dia", dia.Date),
                                   Parameter("horainicio", horainicio),
                                   Parameter("horatermo", horatermo))
            For Each r As DataRow In dt.Rows
                Dim pk_matricula As Integer = r.Try("Fk_Matricula", 0)
                Dim faltas = New DTOTipoFalta With {.PK_MatriculaFalta = r.Try("Pk_MatriculaFalta", 0),
                            .FK_TipoFalta = r.Try("Fk_TipoFalta", 0),
                            .FK_MatrizModuloVocacional = r.Try("FK_MatrizModuloVocacional", 0)}
                ' Groups rows by enrolment. The first row for an enrolment creates its list and
                ' later rows append to it, so an enrolment with no absences has no key.
                If dicFaltas.ContainsKey(pk_matricula) Then
                    dicFaltas(pk_matricula).Add(faltas)
                Else
                    dicFaltas(pk_matricula) = {faltas}.ToList
                End If
            Next
        End Using
        Return dicFaltas
    End Function

    ''' <summary>
    ''' Retorna os alunos que faltaram no dia para a turma, disciplina e tempo lectivo
    ''' fornecidos por parâmetro
    ''' </summary>
    ''' <param name="dia">Dia a consultar </param>
    ''' <param name="pkTurma">PkTurma o dia, pkturma, pkdisciplina e horas é usado para procurar </param>
    ''' <param name="pkDisciplina">gerir o que falta por turma</param>
    ''' <param name="preEscolar"></param>
    ''' <param name="pkOfertaTurno"></param>
    ''' <param name="horaInicio"></param>
    ''' <param name="horaTermo"></param>
    ''' <returns></returns>
    Public Function DaListaPKAlunosFaltaramDiaTempoLectivoDisciplina(dia As Date,
                                                                     pkTurma As Integer,
                                                                     pkDisciplina As Integer,
                                                                     preEscolar As Boolean,
                                                                     pkOfertaTurno As Integer,
                                                                     horaInicio As String,
                                                                     horaTermo As String) As List(Of Integer)
        ' construir sql para recuperar alunos
        Dim sqlQ As String = DB.Select(Matricula.Columns.Fk_Aluno) _
            .From(MatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .BuildSqlStatement() &
            " WHERE " & MatriculaFaltum.Columns.DataFalta & " = CONVERT(DATETIME, @dia, 105)" &
            " AND " & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
        ' Pre-school classes are matched on day and class only; subject, lesson times and shift
        ' are ignored for them.
        If Not preEscolar Then
            sqlQ &= " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina" &
                    " AND " & MatriculaFaltum.Columns.HoraInicio & " = @horaInicio" &
                    " AND " & MatriculaFaltum.Columns.HoraTermo & " = @horaTermo"
            ' A shift id of 0 or less means the query is not limited to one shift.
            If (pkOfertaTurno > 0) Then
                sqlQ &= " AND " & LinhaMatricula.Columns.Fk_OfertaTurno & " = @pkOfertaTurno"
            End If
        End If

        Dim util As New UtilService
        ' Every parameter is always supplied, including ones the SQL does not use, because the
        ' query text changes with the branches above.
        Dim dt As DataTable = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQ,
                                Parameter("dia", dia),
                                Parameter("pkTurma", pkTurma),
                                Parameter("pkDisciplina", pkDisciplina),
                                Parameter("horaInicio", horaInicio),
                                Parameter("horaTermo", horaTermo),
                                Parameter("pkOfertaTurno", pkOfertaTurno))

        ' Distinct student keys, so a student with several matching records is listed once.
        Return dt.Distinct(Matricula.Columns.Fk_Aluno)
    End Function


    ''' <summary>
    ''' Retorna o total de faltas de uma linha de matricula
    ''' </summary>
    ''' <param name="diaInicio"></param>
    ''' <param name="diaFim"></param>
    ''' <param name="pksLinhaMatricula"></param>
    ''' <param name="pksTipoFalta"></param>
    ''' <returns></returns>
    Public Function DaTotalFaltasLinhaMatriculaTipoFalta(diaInicio As Date,
                                                   diaFim As Date,
                                                   pksLinhaMatricula As List(Of Integer),
                                                   pksTipoFalta As List(Of Integer)) As DataTable
        ' Counts records per type, enrolment line, date and start time, so each output row is the
        ' number of absences of one type in one slot of one line. The result columns are Faltas,
        ' Fk_TipoFalta and Fk_LinhaMatricula, plus the grouped date and start time.
        Dim sqlQ As String = DB.Select(New SubSonic.Aggregate(MatriculaFaltum.Pk_MatriculaFaltaColumn, "Faltas", AggregateFunction.Count),
                                       New SubSonic.Aggregate(MatriculaFaltum.Fk_TipoFaltaColumn, "Fk_TipoFalta", AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(MatriculaFaltum.Fk_LinhaMatriculaColumn, "Fk_LinhaMatricula", AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(MatriculaFaltum.DataFaltaColumn, AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(MatriculaFaltum.HoraInicioColumn, AggregateFunction.GroupBy)) _
            .From(MatriculaFaltum.Schema) _
            .BuildSqlStatement() &
            " HAVING " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @diaInicio AND @diaFim " &
            " AND " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " IN " & UtilService.BuildIN(pksLinhaMatricula, "") &
            " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " IN " & UtilService.BuildIN(pksTipoFalta, "")
        ' Both range bounds are passed as dates only, so the whole last day is included when
        ' stored dates have no time part.
        Return Q(BdItem.MilaLia_Basico, sqlQ, Parameter("diaInicio", diaInicio.Date),
                                               Parameter("diaFim", diaFim.Date))
    End Function


End Class
End Namespace
