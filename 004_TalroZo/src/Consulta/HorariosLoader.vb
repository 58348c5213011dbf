Imports System.Collections.Concurrent
Imports MilaLia.Core
Imports System.Data.SqlClient
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports InovarRecorrenteDAL.DAL
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data.DataTables

Namespace Consulta
Public Class HorariosLoader

    ''' <summary>
    ''' Takes the week that contains umaDataSemana, asks the horarios service for the class
    ''' timetable between the earliest and latest date of that week, and turns each entry into a
    ''' DTOHorarioConsulta. The academic year comes from the class itself. Results keep the order
    ''' the service returns them in, and an empty service result gives an empty list.
    ''' </summary>
    Public Function DaListaHorario(idTurma As Integer, umaDataSemana As DateTime) As List(Of DTOHorarioConsulta)
        Dim util As New GLOBAL_.UtilService
        Dim lsHorariosTemp As New List(Of DTOHorarioConsulta)

        'define varaiveis para facilitar
        Dim datasDaSemana As List(Of DateTime) = util.DaDatasSemana(umaDataSemana, False)
        ' Taking Min and Max bounds the query by the week's first and last day, whatever order
        ' DaDatasSemana returns its dates in.
        Dim datasMin As Date = datasDaSemana.Min()
        Dim datasMax As Date = datasDaSemana.Max()

        Dim lsHorarios = BriteRix.DAL.HorariosService.DaHorarioTurmaEntreDatas(idTurma, datasMin, datasMax, New BriteRix.DAL.TurmaWebService().GetAnoLetivoTurma(idTurma), BriteRix.DAL.UtilService.GetSumariosPorHoraInicioFim())

        For Each d As BriteRix.DAL.HorariosService.HorarioInovarAlunos In lsHorarios
            'String do Title
            Dim title As String = d.Disciplina & "(" & d.Sala & ")" & vbNewLine & d.Professor

            'Add time para as datas de inicio e fim
            Dim di As Date = d.Dia.AddTime(d.HoraInicio)
            ' The start and end instants are the entry's day plus its start and end times. For
            ' example, a Dia at midnight with a HoraInicio of 08:30 gives that day at 08:30.
            Dim df As Date = d.Dia.AddTime(d.HoraTermo)

            lsHorariosTemp.Add(New DTOHorarioConsulta(title, di, df))
        Next

        Return lsHorariosTemp
    End Function
    ''' <summary>
    ''' Builds the same kind of weekly list by reading HorarioData rows for the class directly. It
    ''' loads every lookup it needs (time slots, turno subject and professor, room abbreviations,
    ''' professor names) in one query each. It then resolves each row in memory.
    ''' </summary>
    Public Function DaListaHorarioRecorrente(idTurma As Integer, umaDataSemana As DateTime) As List(Of DTOHorarioConsulta)
        Dim util As New GLOBAL_.UtilService
        Dim lsHorariosTemp As New List(Of DTOHorarioConsulta)

        'define varaiveis para facilitar
        Dim datasDaSemana As List(Of DateTime) = util.DaDatasSemana(umaDataSemana, False)
        ' The condition uses the named parameters datasMin and datasMax. The Q call fills them
        ' with the .Date of the week's bounds, so time parts are dropped.
        Dim sqlx = util.SQLIsBetweenParam(HorarioData.Columns.Data, "datasMin", "datasMax")
        ' The aliases fix the column names that the later DataRow lookups ("Fk_OfertaTurno",
        ' "Fk_Sala", "Fk_OfertaCurricular") rely on.
        Dim sSql = DB.Select(HorarioData.Columns.Pk_HorarioDatas, HorarioData.Columns.Data, HorarioData.Columns.TempoLectivo, $"{HorarioData.Columns.Fk_OfertaTurno} Fk_OfertaTurno", $"{HorarioData.Columns.Fk_Sala} Fk_Sala", $"{HorarioData.Columns.Fk_OfertaCurricular} Fk_OfertaCurricular").From(HorarioData.Schema).BuildSqlStatement()
        ' The class id travels as a parameter, and ordering by Data makes the output chronological
        ' by day.
        sSql = $"{sSql} WHERE {HorarioData.Columns.Fk_Turma} = @idTurma AND {sqlx} ORDER BY {HorarioData.Columns.Data} ASC"
        Dim tabela = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, sSql, MilaLia.Core.SQL.Parameter(Of Integer)("idTurma", idTurma), New SqlParameter() {MilaLia.Core.SQL.Parameter(Of Date)("datasMin", datasDaSemana.Min().Date), MilaLia.Core.SQL.Parameter(Of Date)("datasMax", datasDaSemana.Max().Date)})
        ' An empty week returns here, before any IN list is built from the distinct ids.
        If tabela.Rows.Count = 0 Then Return lsHorariosTemp
        ' The distinct turno and room ids feed the IN filters below, so each lookup table is
        ' loaded once rather than once per row.
        Dim lstOfertaTurno = tabela.Select().Distinct("Fk_OfertaTurno").ToList
        Dim lstSala = tabela.Select().Distinct("Fk_Sala").ToList()

        ' Maps each Tempo number of the class's academic year to its HoraInicio and HoraTermo,
        ' reached through the Turma-to-AnoLectivo join.
        Dim tblTempoLectivo = DB.Select(AnoLectivoTempoLectivo.Columns.Tempo, AnoLectivoTempoLectivo.Columns.HoraInicio, AnoLectivoTempoLectivo.Columns.HoraTermo).From(AnoLectivoTempoLectivo.Schema).InnerJoin(AnoLectivo.Pk_AnoLectivoColumn, AnoLectivoTempoLectivo.Fk_AnoLectivoColumn).InnerJoin(Turma.AnoLectivoColumn, AnoLectivo.AnoColumn).Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0)

        ' Grouping by every selected column leaves one row per turno and professor pair. The left
        ' join keeps turnos that have no professor.
        Dim tblOfertaTurno = DB.Select(New SubSonic.Aggregate(Disciplina.Columns.Sigla, "Sigla", AggregateFunction.GroupBy), New SubSonic.Aggregate(Disciplina.Columns.Pk_Disciplina, "Pk_Disciplina", AggregateFunction.GroupBy), New SubSonic.Aggregate(OfertaTurno.Columns.Numero, "Numero", AggregateFunction.GroupBy), New SubSonic.Aggregate(OfertaTurno.Columns.Pk_OfertaTurno, "Pk_OfertaTurno", AggregateFunction.GroupBy), New SubSonic.Aggregate(OfertaTurno.Columns.Fk_OfertaCurricular, "FK_OfertaCurricular", AggregateFunction.GroupBy), New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn.QualifiedName, "FK_Professor", AggregateFunction.GroupBy)).From(OfertaCurricular.Schema).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).LeftOuterJoin(ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).Where(OfertaTurno.Columns.Pk_OfertaTurno).In(lstOfertaTurno).ExecuteDataSet.Tables(0)

        Dim lstProfessores = tblOfertaTurno.Distinct(ProfessorTurno.Columns.Fk_Professor)
        Dim lstProfessoresColecao = New GalmelioDal.DALIDENT.ProfessorCollection().Where(GalmelioDal.DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, lstProfessores).Load().GetList()

        ' Maps Pk_Sala to Abreviatura so each row can look up its room without a further query.
        Dim Salas = DB.Select("DISTINCT " & Sala.Columns.Pk_Sala, Sala.Columns.Abreviatura).From(Sala.Schema).Where(Sala.Columns.Pk_Sala).In(lstSala).ExecuteDataSet.Tables(0).ToDictionary(Of Integer, String)(Sala.Columns.Pk_Sala, Sala.Columns.Abreviatura)

        For Each dr As DataRow In tabela.Rows
            Dim Fk_OfertaCurricular = dr.Try("Fk_OfertaCurricular", 0)
            Dim Fk_OfertaTurno = dr.Try("Fk_OfertaTurno", 0)
            Dim Fk_Sala = dr.Try("Fk_Sala", 0)
            Dim TempoLectivo = dr.Try("TempoLectivo", 0)
            Dim Data = dr.Try("Data", New Date(1900, 1, 1))
            Dim Sigla As String = ""
            ' If no turno matches, Professor stays 0, and the Find below then matches only a
            ' professor whose key is 0.
            Dim Professor As Integer = Nothing
            Dim Nsala = If(Salas.ContainsKey(Fk_Sala), Salas(Fk_Sala), "")
            ' The match uses both the oferta curricular and the turno. A turno with several
            ' professors gives several rows, and only the first is used.
            Dim oTurno = tblOfertaTurno.Select($"FK_OfertaCurricular = {Fk_OfertaCurricular} and Pk_OfertaTurno = {Fk_OfertaTurno}")
            If oTurno.Count > 0 Then
                Sigla = oTurno(0).Try("Sigla", "")
                Professor = oTurno(0).Try("FK_Professor", 0)
            End If
            ' Each TempoLectivo value must have a slot row, because element (0) is read without a
            ' check.
            Dim hora = tblTempoLectivo.Select($"Tempo = {TempoLectivo}")(0)
            ' The date is rebuilt as day text plus short time text and parsed again, so the result
            ' depends on the current culture reading both formats back.
            Dim DataInicio = Date.Parse($"{Data.To_ddmmyyyy_ZeroPadded} {hora.Try("HoraInicio", New Date(1900, 1, 1)).ToShortTimeString}")
            Dim DataFim = Date.Parse($"{Data.To_ddmmyyyy_ZeroPadded} {hora.Try("HoraTermo", New Date(1900, 1, 1)).ToShortTimeString}")

            Dim prof = lstProfessoresColecao.Find(Function(x) x.Pk_Professor = Professor)
            ' The title is "Sigla(room)" and a line break, followed by the professor's short name
            ' only when one was found.
            Dim tit = $"{Sigla}({Nsala})" & vbNewLine
            If prof IsNot Nothing Then
                tit = tit & prof.NomeReduzido
            End If
            lsHorariosTemp.Add(New DTOHorarioConsulta(tit, DataInicio, DataFim))
        Next

        Return lsHorariosTemp
    End Function

    ''' <summary>
    ''' Builds a student's timetable between two dates for the given academic year. Entries are
    ''' converted in parallel into a ConcurrentBag, because the lambda runs on several threads at
    ''' once. The result is sorted by DataInicio, since the bag's order is arbitrary.
    ''' </summary>
    Public Function DaListaHorarioAlunoProfissional(idAluno As Integer, DataInicio As Date, DataFim As Date, AnoLectivo As Integer) As List(Of DTOHorarioConsulta)

        Dim agCloud As New ConcurrentBag(Of DTOHorarioConsulta)
        ' Unlike the other methods, this template puts a space between the subject and the
        ' parenthesised room.
        Dim template As String = "{0} ({1}){2}{3}"

        Dim matriz = BriteRix.DAL.HorariosService.DaHorarioAlunoEntreDatas(idAluno, DataInicio, DataFim, AnoLectivo, BriteRix.DAL.UtilService.GetSumariosPorHoraInicioFim())

        Parallel.ForEach(matriz, Sub(h)
                                     ' HoraInicio and HoraTermo are joined to the day text as
                                     ' strings, so they must be in a time format that Date.Parse
                                     ' accepts.
                                     Dim inicioHorario = Date.Parse(h.Dia.To_ddmmyyyy_ZeroPadded & " " & h.HoraInicio)
                                     Dim fimHorario = Date.Parse(h.Dia.To_ddmmyyyy_ZeroPadded & " " & h.HoraTermo)
                                     Dim titulo = String.Format(template, h.Disciplina, h.Sala, vbNewLine, h.Professor)
                                     agCloud.Add(New DTOHorarioConsulta(titulo, inicioHorario, fimHorario))
                                 End Sub)

        Return agCloud.OrderBy(Function(x) x.DataInicio).ToList
    End Function
End Class
End Namespace
