' Builds the calendar events a teacher view shows for a date range: absences and behaviour records
' for both disciplines and modules, agenda entries, and notifications, each turned into a
' DTOEvento. DaEventos is the entry point and picks one builder by ClassesEventos, or runs all
' seven and merges them. The absence builders follow the same path: a date-bounded query for the
' events, batched dictionary lookups for student names and absence types, a second query for
' running totals per student and subject, and a percentage table that sets each event's
' importance. No state is shared between calls, since every method creates the helper services and
' dictionaries it needs.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace InovarProfij
''' <summary>
''' Holds no fields, so instances are interchangeable and each public call is independent of any
''' earlier one.
''' </summary>
Public Class EventosService

    ''' <summary>
    ''' Builds one absence event per module absence in the range. A zero pkTurma, pkAluno or
    ''' pkMatrizCurricular means that filter is not applied. anoLectivo is accepted but not read
    ''' here. Each event's description ends with the student's running counts for that module, and
    ''' its importance comes from the enrolment's absence percentage.
    ''' </summary>
    Public Function DaListaFaltasModulos(ByVal pkTurma As Integer, ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, ByVal pkAluno As Integer, ByVal pkMatrizCurricular As Integer, ByVal anoLectivo As Integer) As List(Of DTOEvento)

        Dim res As New List(Of DTOEvento)
        Dim hashUfcds As Dictionary(Of Integer, DALMISI.Cursos_Ufcd)

        ' pkTurma of 0 means no class filter anywhere in this method, because the class clauses
        ' below are only appended when pkTurma > 0. That is why the overload without a class is
        ' used here.
        If (pkTurma = 0) Then
            hashUfcds = (New ProfessorService).DaHashModulosDoCursoPelaTurma()
        Else
            hashUfcds = (New ProfessorService).DaHashModulosDoCursoPelaTurma(pkTurma)
        End If

        ' Joins each module absence through its enrolment line, shift offer, modular offer and
        ' modular matrix to the enrolment and course. It keeps rows whose DataFalta is in the
        ' range, parsed with SQL Server CONVERT style 105, and whose course level is in the fixed
        ' list. The module id is aliased Pk_Disciplina and the MatrizModular key
        ' Pk_MatrizCurricular, so the loop reads the same column names DaListaFaltas uses.
        Dim query As String = "SELECT DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AS Fk_Aluno, " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " AS Pk_Matricula, " & DALENSINOBASICO.MatriculaFaltaModulo.Pk_MatriculaFaltaModuloColumn.QualifiedName & " Pk_MatriculaFalta, " & DALENSINOBASICO.MatriculaFaltaModulo.DataFaltaColumn.QualifiedName & " DataFalta, " & DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula, " & DALENSINOBASICO.MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn.QualifiedName & " Fk_LinhaMatricula, " & DALENSINOBASICO.MatriculaFaltaModulo.Fk_TipoFaltaColumn.QualifiedName & " Fk_TipoFalta, " & DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName & " Pk_Disciplina, " & DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular & " Pk_MatrizCurricular, " & DALENSINOBASICO.MatriculaFaltaModulo.HoraInicioColumn.QualifiedName & " HoraInicio, " & DALENSINOBASICO.MatriculaFaltaModulo.HoraTermoColumn.QualifiedName & " HoraTermo " & " FROM " & DALENSINOBASICO.Tables.MatriculaFaltaModulo & " JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaModulo & " ON " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo & " = " & DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " JOIN " & DALENSINOBASICO.Tables.OfertaTurnoModulo & " ON " & DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo & " = " & DALENSINOBASICO.OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " JOIN " & DALENSINOBASICO.Tables.OfertaModular & " ON " & DALENSINOBASICO.OfertaTurnoModulo.Columns.Fk_OfertaModular & " = " & DALENSINOBASICO.OfertaModular.Columns.Pk_OfertaModular & " JOIN " & DALENSINOBASICO.Tables.MatrizModular & " ON " & DALENSINOBASICO.OfertaModular.Columns.Fk_MatrizModular & " = " & DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular & _
            " JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " & DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & _
            " JOIN " & DALENSINOBASICO.Tables.Curso & " ON " & DALENSINOBASICO.MatrizModular.Columns.Fk_Curso & " = " & DALENSINOBASICO.Curso.Columns.Pk_Curso & _
            " LEFT JOIN " & DALENSINOBASICO.Tables.ProfessorSumarioModulo & " ON " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " = " & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " AND " & DALENSINOBASICO.MatriculaFaltaModulo.HoraInicioColumn.QualifiedName & " = " & DALENSINOBASICO.ProfessorSumarioModulo.HoraInicioColumn.QualifiedName & " AND " & DALENSINOBASICO.MatriculaFaltaModulo.HoraTermoColumn.QualifiedName & " = " & DALENSINOBASICO.ProfessorSumarioModulo.HoraTermoColumn.QualifiedName & " WHERE " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta & " BETWEEN CONVERT(DATETIME, @dataInicio , 105) AND CONVERT(DATETIME, @dataTermo, 105) " & _
            " AND " & DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino & " IN (18,19,20,21) "

        ' Optional filters are appended as text but stay parameterised. All five parameters are
        ' still passed to SQL.Q, even when their clause was left out.
        If pkTurma > 0 Then
            query = query & " AND " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma "
        End If

        If pkAluno > 0 Then
            query = query & " AND " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = @pkAluno "
        End If

        If pkMatrizCurricular > 0 Then
            query = query & " AND " & DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular & " = @pkMatrizCurricular "
        End If

        ' Newest absence first, then latest start hour within a day, matching the order the events
        ' are added to the result.
        query = query & " ORDER BY " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta & " DESC, " & DALENSINOBASICO.MatriculaFaltaModulo.HoraInicioColumn.QualifiedName & " DESC"

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermo", dataTermo), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular))

        ' Distinct ids taken from the whole result feed one batched lookup each, so the loop does
        ' dictionary reads instead of a query per row.
        Dim listaAlunos As List(Of Integer) = dt.Distinct("Fk_Aluno")
        Dim listaDisciplinas As List(Of Integer) = dt.Distinct("Pk_Disciplina")

        Dim hashAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(listaAlunos)
        Dim hashTiposFalta As Dictionary(Of Integer, DALMISI.TipoFaltum) = EnsinoBasico.UtilService.HashTipoFalta(dt.Distinct("Fk_TipoFalta"))

        ' The totals query has no date bound. It counts every absence the listed students have in
        ' the listed modules, so the figures in each description are overall counts, not counts
        ' within the range. The id lists are embedded as literal IN lists built from integers, not
        ' as parameters.
        Dim queryFaltas As String = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno", (DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName) & " Fk_Disciplina", DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_Matricula, DALENSINOBASICO.MatriculaFaltaModulo.Columns.Fk_TipoFalta & " Fk_TipoFalta", DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta & " DataFalta", DALENSINOBASICO.MatriculaFaltaModulo.Columns.HoraInicio).From(DALENSINOBASICO.MatriculaFaltaModulo.Schema).InnerJoin(DALENSINOBASICO.LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, DALENSINOBASICO.MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, DALENSINOBASICO.LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn).InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn).BuildSqlStatement() & " WHERE " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN " & GLOBAL_.UtilService.BuildIN(listaAlunos, "") & " AND " & DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(listaDisciplinas, "")

        ' Same class restriction as the main query, so the totals cover only enrolments in that
        ' class when one is given.
        If pkTurma > 0 Then
            queryFaltas = queryFaltas & " AND " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma "
        End If


        Dim dtFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, queryFaltas, SQL.Parameter("pkTurma", pkTurma))

        Dim hashCargas As Dictionary(Of Integer, Double)

        ' Keyed by the MatrizModular id, which the loop reads from the Pk_MatrizCurricular alias
        ' to get the module's hours.
        If (pkTurma = 0) Then
            hashCargas = (New CurriculosService).DaListaCargaHorariaModulos()
        Else
            hashCargas = (New CurriculosService).DaListaCargaHorariaModulos(pkTurma)
        End If


        ' Tracks absence ids already turned into events. Contains is a linear scan, so cost grows
        ' with the number of rows.
        Dim us As New EnsinoBasico.UtilService
        Dim listaPkEventos As New List(Of Integer)

        ' Keyed by Pk_Matricula. The value is compared against CheckPercentagens levels below to
        ' grade each event.
        Dim percentagens As Dictionary(Of Integer, Integer) = (New EnsinoBasico.MatriculaService).Get_PercentagemFaltas(pkTurma, pkMatrizCurricular)

        For Each row As DataRow In dt.Rows
            Dim pkEvento As Integer = CInt(row("Pk_MatriculaFalta"))
            ' An absence id seen before is skipped, so each Pk_MatriculaFalta yields at most one
            ' event even if the joined result returns it more than once.
            If listaPkEventos.Contains(pkEvento) Then Continue For

            listaPkEventos.Add(pkEvento)


            ' Row.Try falls back to an empty string, so a null hour shows as blank in the
            ' description instead of failing.
            Dim horaInicio As String = row.Try("HoraInicio", "")
            Dim horaTermo As String = row.Try("HoraTermo", "")

            ' hashAlunos is indexed directly, so every Fk_Aluno in the result must have been
            ' returned by DaIdentAlunos.
            Dim nome As String = hashAlunos(row.Try("Fk_Aluno", 0)).Nome
            ' Example result: "08:30 - 09:20 - <Falta description> - <student name> - <UFCD code>
            ' (<type letter>)". The UFCD code comes from the course-module lookup and the letter
            ' from the absence-type lookup.
            Dim descricao As String = horaInicio & " - " & horaTermo & " - " & ClassesEventos.Falta.GetDescription & " - " & nome & " - " & hashUfcds(row.Try("Pk_Disciplina", 0)).Ufcd & " (" & hashTiposFalta(row.Try("Fk_TipoFalta", 0)).Letra & ")"


            ' DataTable.Select filters the totals table in memory to this student and this module.
            ' Every matching row is counted, whatever its date.
            Dim rows() As DataRow = dtFaltas.Select("Fk_Aluno = " & row.Try("Fk_Aluno", 0) & " AND Fk_Disciplina = " & row.Try("Pk_Disciplina", 0))

            ' Each type is counted separately over the same filtered rows. A row whose type
            ' matches none of the four is not counted at all.
            Dim faltasInjustificadas As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.Injustificada).Count
            Dim faltasJParaIgnorar As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.JaJustificada).Count
            Dim faltasJustificadas As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.Justificada).Count
            Dim faltasAtraso As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.Atraso).Count

            ' The maximum is derived from the module's hours taken from hashCargas. That
            ' dictionary must contain the row's matrix id, or the lookup throws.
            Dim maximo As Double = (New EnsinoBasico.UtilService).DaNumeroMaximoFaltas(hashCargas(row.Try("Pk_MatrizCurricular", 0)), 0)

            ' With 3 unjustified, 0 already-justified, 1 justified, 2 late and a maximum of 10,
            ' the suffix reads " (3I - 0J - 1M - 2D - 10MX)".
            descricao = descricao & " (" & faltasInjustificadas & "I - " & faltasJParaIgnorar & "J - " & faltasJustificadas & "M - " & faltasAtraso & "D - " & maximo & "MX)"

            Dim importancia As ImportanciaEventos = ImportanciaEventos.Normal
            ' An enrolment with no percentage entry produces no event at all, even though its
            ' absence id was already recorded above.
            If (Not percentagens.ContainsKey(row.Try("Pk_Matricula", 0))) Then Continue For
            Dim _percentagens As Integer = percentagens(row.Try("Pk_Matricula", 0))
            ' Only an exact match with Medio gives Importante. Any value at or above Alto gives
            ' MuitoImportante, and everything else stays Normal. For example, a value between
            ' Medio and Alto stays Normal.
            If (_percentagens = CheckPercentagens.Medio) Then
                importancia = ImportanciaEventos.Importante
            ElseIf (_percentagens >= CheckPercentagens.Alto) Then
                importancia = ImportanciaEventos.MuitoImportante

            End If

            ' The details list is empty for absences. The hours are passed separately so the
            ' comparator and the view can use them alongside the date.
            res.Add(New DTOEvento(GLOBAL_.UtilService.CDateMinha(row("DataFalta")), descricao, ClassesEventos.Falta, New List(Of String), importancia, horaInicio, horaTermo))
        Next
        Return res

    End Function

    ''' <summary>
    ''' Dispatches on tipo. A single-type request returns that builder's list as is, already ordered
    ''' by its SQL. For Falta and Comportamento it covers only the discipline variants. Any other
    ''' tipo value merges all seven builders.
    ''' </summary>
    Public Function DaEventos(pkProfessor As Integer, pkTurma As Integer, tipo As ClassesEventos, dataInicio As DateTime, dataTermo As DateTime, ByVal pkAluno As Integer, ByVal pkMatrizCurricular As Integer, ByVal anoLectivo As Integer) As List(Of DTOEvento)
        If tipo = ClassesEventos.Falta Then
            ' pkProfessor is not passed here, so the absence lists do not depend on the teacher.
            Return DaListaFaltas(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular, anoLectivo)

        ElseIf tipo = ClassesEventos.Comportamento Then
            Return DaListaComportamentos(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular)

        ElseIf tipo = ClassesEventos.Agenda Then
            Return DaAgenda(pkTurma, dataInicio, dataTermo, pkMatrizCurricular)

        ElseIf tipo = ClassesEventos.Notificacoes Then
            Return DaNotificacoes(dataInicio, dataTermo, pkProfessor)

        Else
            Dim res As New List(Of DTOEvento)
            res.AddRange(DaListaFaltas(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular, anoLectivo))
            res.AddRange(DaListaFaltasModulos(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular, anoLectivo))
            res.AddRange(DaListaComportamentos(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular))
            res.AddRange(DaListaComportamentosModulos(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular))
            res.AddRange(DaAgenda(pkTurma, dataInicio, dataTermo, pkMatrizCurricular))
            res.AddRange(DaAgendaMdulos(pkTurma, dataInicio, dataTermo, pkMatrizCurricular))
            res.AddRange(DaNotificacoes(dataInicio, dataTermo, pkProfessor))

            ' Each builder orders only its own rows, so the merged list must be re-sorted to
            ' interleave the types by date and time, newest first.
            res.Sort(New ComparadorDTOEventoDecrescenteDataTempo)

            Return res
        End If

    End Function

    ''' <summary>
    ''' Discipline counterpart of DaListaFaltasModulos. The class filter is always applied here
    ''' rather than being optional. The maximum is read from OfertaCurricular.MaximoFaltas instead
    ''' of being computed from hours, and the subject name comes straight from
    ''' Disciplina.NomeExtenso. anoLectivo is not read.
    ''' </summary>
    Private Function DaListaFaltas(pkTurma As Integer, dataInicio As DateTime, dataTermo As DateTime, ByVal pkAluno As Integer, ByVal pkMatrizCurricular As Integer, ByVal anoLectivo As Integer) As List(Of DTOEvento)
        Dim res As New List(Of DTOEvento)

        ' Joins each absence through its enrolment line, shift offer, curricular offer and matrix
        ' to the enrolment, discipline and class. It selects MaximoFaltas and the discipline name
        ' so no further lookup is needed for them. The summary and block tables are LEFT JOINed,
        ' so absences without a matching summary are still returned.
        Dim query As String = "SELECT DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AS Fk_Aluno, " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " AS Pk_Matricula, " & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso, " & DALENSINOBASICO.MatriculaFaltum.Pk_MatriculaFaltaColumn.QualifiedName & " Pk_MatriculaFalta, " & DALENSINOBASICO.MatriculaFaltum.DataFaltaColumn.QualifiedName & " DataFalta, " & DALENSINOBASICO.MatriculaFaltum.HoraInicioColumn.QualifiedName & " HoraInicio, " & DALENSINOBASICO.MatriculaFaltum.HoraTermoColumn.QualifiedName & " HoraTermo, " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula, " & DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " Fk_LinhaMatricula, " & DALENSINOBASICO.MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " Fk_TipoFalta, " & DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Pk_Disciplina, " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular, " & DALENSINOBASICO.OfertaCurricular.Columns.MaximoFaltas & " MaximoFaltas, " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano" & " FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " JOIN " & DALENSINOBASICO.Tables.Disciplina & " ON " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " JOIN " & DALENSINOBASICO.Tables.Turma & " ON " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Columns.Pk_Turma & _
            " LEFT JOIN " & DALENSINOBASICO.Tables.ProfessorSumario & " ON " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " = " & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " AND " & DALENSINOBASICO.MatriculaFaltum.HoraInicioColumn.QualifiedName & " = " & DALENSINOBASICO.ProfessorSumario.HoraInicioColumn.QualifiedName & " AND " & DALENSINOBASICO.MatriculaFaltum.HoraTermoColumn.QualifiedName & " = " & DALENSINOBASICO.ProfessorSumario.HoraTermoColumn.QualifiedName & _
            " LEFT JOIN " & DALENSINOBASICO.Tables.ProfessorSumarioBloco & " ON " & DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & " = " & DALENSINOBASICO.ProfessorSumarioBloco.Columns.Fk_ProfessorSumario & _
            " WHERE " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo , 105) AND " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " = @pkTurma "

        ' Only the student and matrix filters are optional. The class clause is already part of
        ' the WHERE above.
        If pkAluno > 0 Then
            query = query & " AND " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = @pkAluno "
        End If

        If pkMatrizCurricular > 0 Then
            query = query & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = @pkMatrizCurricular "
        End If

        ' Sorts by date, then start hour, both descending, to match the event order.
        query = query & " ORDER BY " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " DESC, " & DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " DESC"

        Dim uService As New GLOBAL_.UtilService
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermo", dataTermo), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular))

        ' One batched lookup per distinct id set, reused by every row in the loop.
        Dim listaAlunos As List(Of Integer) = dt.Distinct("Fk_Aluno")
        Dim listaDisciplinas As List(Of Integer) = dt.Distinct("Pk_Disciplina")

        Dim hashAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(listaAlunos)
        Dim hashTiposFalta As Dictionary(Of Integer, DALMISI.TipoFaltum) = EnsinoBasico.UtilService.HashTipoFalta(dt.Distinct("Fk_TipoFalta"))

        ' Totals query over every absence date, limited to this class and to the students and
        ' disciplines found above. It also returns HoraTermo, which the counts below do not use.
        Dim queryFaltas As String = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno", DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina", DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula, DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta", DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " DataFalta", DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " HoraInicio", DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " HoraTermo").From(DALENSINOBASICO.MatriculaFaltum.Schema).InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement() & " WHERE " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma  AND " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN " & GLOBAL_.UtilService.BuildIN(listaAlunos, "") & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(listaDisciplinas, "")


        ' Only @pkTurma appears in this statement, so it is the only parameter passed.
        Dim dtFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, queryFaltas, SQL.Parameter("pkTurma", pkTurma))

        Dim hashCargas As Dictionary(Of Integer, Double) = (New CurriculosServiceNovoLayout).DaListaCargaHoraria(pkTurma)

        Dim us As New EnsinoBasico.UtilService
        Dim listaPkEventos As New List(Of Integer)

        ' Same percentage source as the module path, keyed by Pk_Matricula.
        Dim percentagens As Dictionary(Of Integer, Integer) = (New EnsinoBasico.MatriculaService).Get_PercentagemFaltas(pkTurma, pkMatrizCurricular)

        For Each row As DataRow In dt.Rows
            Dim pkEvento As Integer = CInt(row("Pk_MatriculaFalta"))
            ' The first occurrence of each absence id wins, and later duplicates are skipped.
            If listaPkEventos.Contains(pkEvento) Then Continue For

            listaPkEventos.Add(pkEvento)


            Dim horaInicio As String = row.Try("HoraInicio", "")
            Dim horaTermo As String = row.Try("HoraTermo", "")

            ' TryGetValue guards only a null Nome. The dictionary read still requires the student
            ' id to be present in hashAlunos.
            Dim nome As String = uService.TryGetValue(hashAlunos(row.Try("Fk_Aluno", 0)).Nome, "")
            ' Same layout as the module description, except the subject is the discipline's full
            ' name read from the row.
            Dim descricao As String = horaInicio & " - " & horaTermo & " - " & ClassesEventos.Falta.GetDescription & " - " & nome & " - " & row.Try("NomeExtenso") & " (" & hashTiposFalta(row.Try("Fk_TipoFalta", 0)).Letra & ")"


            ' Counts are per student and discipline across the whole class, not per enrolment
            ' line.
            Dim rows() As DataRow = dtFaltas.Select("Fk_Aluno = " & row.Try("Fk_Aluno", 0) & " AND Fk_Disciplina = " & row.Try("Pk_Disciplina", 0))

            Dim faltasInjustificadas As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.Injustificada).Count
            Dim faltasJParaIgnorar As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.JaJustificada).Count
            Dim faltasJustificadas As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.Justificada).Count
            Dim faltasAtraso As Integer = rows.Where(Function(x) x.Try("Fk_TipoFalta", 0) = TipoFalta.Atraso).Count

            ' A null MaximoFaltas becomes 0, so the description then ends in "0MX".
            Dim maximo As Integer = uService.TryGetValue(row("MaximoFaltas"), 0)

            descricao = descricao & " (" & faltasInjustificadas & "I - " & faltasJParaIgnorar & "J - " & faltasJustificadas & "M - " & faltasAtraso & "D - " & maximo & "MX)"


            Dim importancia As ImportanciaEventos = ImportanciaEventos.Normal
            ' Unlike the module path, there is no presence check here. An enrolment missing from
            ' percentagens raises KeyNotFoundException and ends the whole call.
            Dim _percentagens As Integer = percentagens(row.Try("Pk_Matricula", 0))
            ' Same grading as the module path: an exact Medio gives Importante, Alto or higher
            ' gives MuitoImportante.
            If (_percentagens = CheckPercentagens.Medio) Then
                importancia = ImportanciaEventos.Importante
            ElseIf (_percentagens >= CheckPercentagens.Alto) Then
                importancia = ImportanciaEventos.MuitoImportante

            End If
            res.Add(New DTOEvento(GLOBAL_.UtilService.CDateMinha(row("DataFalta")), descricao, ClassesEventos.Falta, New List(Of String), importancia, horaInicio, horaTermo))
        Next
        Return res

    End Function

    ''' <summary>
    ''' Behaviour records for disciplines are loaded through ComportamentoAlunoService rather than
    ''' SQL here. The matrix id is first translated to its discipline id, because that is what the
    ''' service filters on.
    ''' </summary>
    Private Function DaListaComportamentos(pkTurma As Integer, dataInicio As DateTime, dataTermo As DateTime, ByVal pkAluno As Integer, ByVal pkMatrizCurricular As Integer) As List(Of DTOEvento)
        Dim res As New List(Of DTOEvento)

        Dim pkDisciplina As Integer = 0
        ' With no matrix, pkDisciplina stays 0 and is passed to the service as is. Otherwise the
        ' MatrizCurricular record is loaded by key to read its discipline.
        If pkMatrizCurricular > 0 Then
            Dim matriz As New DALENSINOBASICO.MatrizCurricular(pkMatrizCurricular)
            pkDisciplina = matriz.Fk_Disciplina
        End If

        Dim cc As New ComportamentoAlunoService
        Dim l As List(Of DTOComportamentoAluno) = cc.GetComportamentosAluno(AppItem.NiveisEnsino, pkTurma, pkAluno, pkDisciplina, dataInicio, dataTermo)


        For Each c As DTOComportamentoAluno In l
            ' Uses " / " between the hours, unlike the absence descriptions. Example: "10:00 /
            ' 10:50 - <Comportamento description> - <student> - Grau 2 - <discipline>".
            Dim descricao As String = c.HoraInicio & " / " & c.HoraTermo & " - " & ClassesEventos.Comportamento.GetDescription & " - " & c.AlunoNome & " - Grau " & c.Grau & " - " & c.Nome_Disciplina
            ' The behaviour text travels in the details list as its single element, not in the
            ' description.
            res.Add(New DTOEvento(c.Data, descricao, ClassesEventos.Comportamento, {c.Comportamento}.ToList, ImportanciaEventos.Normal, c.HoraInicio, c.HoraTermo))
        Next

        Return res

    End Function

    ''' <summary>
    ''' Agenda entries for a class's disciplines in the range. The class clause is always applied
    ''' and the matrix filter is optional.
    ''' </summary>
    Private Function DaAgenda(pkTurma As Integer, dataInicio As DateTime, dataTermo As DateTime, ByVal pkMatrizCurricular As Integer) As List(Of DTOEvento)
        Dim res As New List(Of DTOEvento)
        ' Joins each agenda entry to its discipline and then to the curricular matrix of that
        ' discipline, so the optional matrix filter below can be applied. DISTINCT collapses rows
        ' that the matrix join repeats with identical selected columns.
        Dim query As String = "SELECT DISTINCT " & DALENSINOBASICO.ProfessorAgenda.Columns.Fk_Professor & " AS Fk_Professor, " & DALENSINOBASICO.ProfessorAgenda.Columns.Descricao & " AS Descricao, " & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso, " & DALENSINOBASICO.ProfessorAgenda.Columns.HoraInicio & " AS HoraInicio, " & DALENSINOBASICO.ProfessorAgenda.Columns.HoraTermo & " HoraTermo ," & DALENSINOBASICO.ProfessorAgenda.Columns.Data & " AS Data" & " FROM " & DALENSINOBASICO.Tables.ProfessorAgenda & " JOIN " & DALENSINOBASICO.Tables.Disciplina & " ON " & DALENSINOBASICO.ProfessorAgenda.Columns.Fk_Disciplina & " = " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " = " & DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " WHERE " & DALENSINOBASICO.ProfessorAgenda.Columns.Data & " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105) AND " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " = @pkTurma "


        If pkMatrizCurricular > 0 Then
            query = query & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = @pkMatrizCurricular "
        End If
        ' Orders by agenda date, then start hour, both descending.
        query = query & " ORDER BY " & DALENSINOBASICO.ProfessorAgenda.Columns.Data & " DESC, " & DALENSINOBASICO.ProfessorAgenda.Columns.HoraInicio & " DESC"

        Dim uService As New GLOBAL_.UtilService
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermo", dataTermo), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular))


        For Each row As DataRow In dt.Rows
            Dim horaInicio As String = row.Try("HoraInicio", "")
            Dim horaTermo As String = row.Try("HoraTermo", "")

            ' Only the hours, the Agenda label and the entry's text go into the description.
            ' Fk_Professor and NomeExtenso are selected but not shown.
            Dim descricao As String = horaInicio & " / " & horaTermo & " - " & ClassesEventos.Agenda.GetDescription & " - " & row.Try("Descricao")
            ' Agenda events are always Normal importance and carry no details.
            res.Add(New DTOEvento(GLOBAL_.UtilService.CDateMinha(row("Data")), descricao, ClassesEventos.Agenda, New List(Of String), ImportanciaEventos.Normal, horaInicio, horaTermo))
        Next
        Return res

    End Function

    ''' <summary>
    ''' Notifications come from the Ident database, not the basic-education one. Rows flagged
    ''' deleted on either side are excluded. A positive idProfessor keeps only notifications where
    ''' that id appears in either of the two professor columns tested.
    ''' </summary>
    Private Function DaNotificacoes(dataInicio As DateTime, dataTermo As DateTime, idProfessor As Integer) As List(Of DTOEvento)
        Dim res As New List(Of DTOEvento)
        Dim query As String = DALIDENT.DB.Select("DISTINCT " & DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorProfissional & " Fk_ProfessorProfissional", DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorAlunos & " Fk_ProfessorAlunos", DALIDENT.NotificacaoProfessor.Columns.Assunto & " Assunto", DALIDENT.NotificacaoProfessor.Columns.Notificacao & " Notificacao", DALIDENT.NotificacaoProfessor.Columns.Data & " Data").From(DALIDENT.NotificacaoProfessor.Schema).BuildSqlStatement() & " WHERE " & DALIDENT.NotificacaoProfessor.Columns.Data & " >= CONVERT(DATETIME, @dataInicio, 105) AND " & DALIDENT.NotificacaoProfessor.Columns.Data & " < DATEADD(DAY, 1, CONVERT(DATETIME, @dataTermo, 105)) AND " & DALIDENT.NotificacaoProfessor.Columns.Apagado & " = 0 AND " & DALIDENT.NotificacaoProfessor.Columns.ApagadoDestinatario & " = 0"

        If idProfessor > 0 Then
            query = query & " AND (" & DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioAlunos & " = @idProfessor  OR " & DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorAlunos & " = @idProfessor)"
        End If

        Dim uService As New GLOBAL_.UtilService()
        ' Both bounds are cut to midnight; the query ends before midnight of the day after
        ' dataTermo, so the whole end day is included.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date), SQL.Parameter("idProfessor", idProfessor))


        ' Ids from both sender columns are joined into one list so a single lookup resolves every
        ' name the loop may need.
        Dim hash As Dictionary(Of Integer, DALIDENT.Professor) = EnsinoBasico.UtilService.DaIdentProfs((dt.Distinct("Fk_ProfessorProfissional").Concat(dt.Distinct("Fk_ProfessorAlunos")).ToList))

        For Each row As DataRow In dt.Rows


            ' A null column reads as 0, which the name choice below treats as absent.
            Dim pkProfissional As Integer = uService.TryGetValue(row("Fk_ProfessorProfissional"), 0)
            Dim pkAluno As Integer = uService.TryGetValue(row("Fk_ProfessorAlunos"), 0)


            Dim assunto As String = uService.TryGetValue(row("Assunto"), "")
            Dim notificacao As String = uService.TryGetValue(row("Notificacao"), "")

            ' Prefers Fk_ProfessorAlunos and falls back to Fk_ProfessorProfissional. For example,
            ' a row with 0 and 42 is named after professor 42. The chosen id must be in hash or
            ' the read throws.
            Dim nome As String = hash(If(pkAluno = 0, pkProfissional, pkAluno)).Nome

            ' A null Data falls back to the current time. Hours are empty, and the notification
            ' body is the single detail entry.
            res.Add(New DTOEvento(row.Try("Data", Now), "Notificação - " & nome & " - " & assunto, ClassesEventos.Notificacoes, New List(Of String)({notificacao}), ImportanciaEventos.Normal, "", ""))
        Next
        Return res
    End Function

    ''' <summary>
    ''' Module counterpart of DaListaComportamentos. The MatrizModular's Fk_Modulo is passed in the
    ''' discipline slot of the module service method.
    ''' </summary>
    Private Function DaListaComportamentosModulos(pkTurma As Integer, dataInicio As DateTime, dataTermo As DateTime, ByVal pkAluno As Integer, ByVal pkMatrizCurricular As Integer) As List(Of DTOEvento)
        Dim res As New List(Of DTOEvento)

        Dim pkDisciplina As Integer = 0
        If pkMatrizCurricular > 0 Then
            ' Loads the modular matrix by key only when a matrix filter was given. Otherwise 0 is
            ' passed on.
            Dim matriz As New DALENSINOBASICO.MatrizModular(pkMatrizCurricular)
            pkDisciplina = matriz.Fk_Modulo
        End If

        Dim cc As New ComportamentoAlunoService
        Dim l As List(Of DTOComportamentoAluno) = cc.GetComportamentosAlunoModulos(AppItem.NiveisEnsino, pkTurma, pkAluno, pkDisciplina, dataInicio, dataTermo)


        For Each c As DTOComportamentoAluno In l
            ' Same description layout as the discipline behaviours, so both kinds look alike once
            ' merged.
            Dim descricao As String = c.HoraInicio & " / " & c.HoraTermo & " - " & ClassesEventos.Comportamento.GetDescription & " - " & c.AlunoNome & " - Grau " & c.Grau & " - " & c.Nome_Disciplina
            res.Add(New DTOEvento(c.Data, descricao, ClassesEventos.Comportamento, {c.Comportamento}.ToList, ImportanciaEventos.Normal, c.HoraInicio, c.HoraTermo))
        Next

        Return res

    End Function

    ''' <summary>
    ''' Module agenda entries, joined to MatrizModular by module id. Unlike DaAgenda, the class
    ''' filter here is optional and applies only when pkTurma &gt; 0.
    ''' </summary>
    Private Function DaAgendaMdulos(pkTurma As Integer, dataInicio As DateTime, dataTermo As DateTime, ByVal pkMatrizCurricular As Integer) As List(Of DTOEvento)
        Dim res As New List(Of DTOEvento)
        ' The column aliased NomeExtenso holds the module id, not a name, and the loop does not
        ' read it.
        Dim query As String = "SELECT DISTINCT " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.Fk_Professor & " AS Fk_Professor, " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.Descricao & " AS Descricao, " & DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName & " AS NomeExtenso, " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.HoraInicio & " AS HoraInicio, " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.HoraTermo & " HoraTermo, " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.Data & " AS Data" & " FROM " & DALENSINOBASICO.Tables.ProfessorAgendaModulo & " JOIN " & DALENSINOBASICO.Tables.MatrizModular & " ON " & DALENSINOBASICO.ProfessorAgendaModulo.Fk_ModuloColumn.QualifiedName & " = " & DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName & " WHERE " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.Data & " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)"

        If pkTurma > 0 Then
            query = query & " AND " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " = @pkTurma "
        End If

        If pkMatrizCurricular > 0 Then
            query = query & " AND " & DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular & " = @pkMatrizCurricular "
        End If
        ' Orders newest date first, then latest start hour, as in DaAgenda.
        query = query & " ORDER BY " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.Data & " DESC, " & DALENSINOBASICO.ProfessorAgendaModulo.Columns.HoraInicio & " DESC"


        Dim uService As New GLOBAL_.UtilService
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermo", dataTermo), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular))


        For Each row As DataRow In dt.Rows
            Dim horaInicio As String = row.Try("HoraInicio", "")
            Dim horaTermo As String = row.Try("HoraTermo", "")

            ' Same description text as discipline agenda entries, so the two kinds cannot be told
            ' apart by their description.
            Dim descricao As String = horaInicio & " / " & horaTermo & " - " & ClassesEventos.Agenda.GetDescription & " - " & row.Try("Descricao")
            res.Add(New DTOEvento(GLOBAL_.UtilService.CDateMinha(row("Data")), descricao, ClassesEventos.Agenda, New List(Of String), ImportanciaEventos.Normal, horaInicio, horaTermo))
        Next
        Return res

    End Function

End Class
End Namespace
