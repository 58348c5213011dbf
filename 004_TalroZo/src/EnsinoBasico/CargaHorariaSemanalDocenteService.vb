' Rebuilds a teacher's weekly teaching load for a school year by deleting the stored
' ProfessorCargaHorarium rows and inserting fresh ones. The public entry points first choose one
' reference week (its Monday and Saturday) and then recalculate either one teacher or every
' teacher of a school, reusing that week. Each recalculation lists the teacher's curricular offers
' and counts the matching timetable slots inside the week. Where slots are found, that count
' replaces the curricular weekly load. Offers taught as joint classes can optionally be left out.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Public Class CargaHorariaSemanalDocenteService
    ''' <summary>
    ''' Computes the reference week for this one teacher and hands it to the shared recalculation.
    ''' </summary>
    Public Sub RecalculaCargaCurricularSemanalDocente(pkProfessor As Integer, anoLectivo As Integer, incTurmasConjuntas As Boolean, user As String, ip As String)
        Dim termoTuple = Get_DataInicioTermo(anoLectivo)
        RecalculaCargaHorariaSemanalDocente(pkProfessor, anoLectivo, incTurmasConjuntas, user, termoTuple.Item1, termoTuple.Item2, ip)
    End Sub

    ''' <summary>
    ''' The reference week is computed once, before the loop, so every teacher of the school is
    ''' measured against the same Monday-to-Saturday window.
    ''' </summary>
    Public Sub RecalculaCargaCurricularSemanalDocentes(pkEscola As Integer, anoLectivo As Integer, incTurmasConjuntas As Boolean, user As String, ip As String)
        Dim termoTuple = Get_DataInicioTermo(anoLectivo)
        For Each professor In (New ProfessorServiceNovoLayout).DaListaProfessores(anoLectivo, pkEscola, True, False)
            RecalculaCargaHorariaSemanalDocente(professor.Key, anoLectivo, incTurmasConjuntas, user, termoTuple.Item1, termoTuple.Item2, ip)
        Next
    End Sub

    ''' <summary>
    ''' Returns the Monday and Saturday of the nearest usable week after today's date, mapped into
    ''' the school year. If the returned week has no Monday or no Saturday, List.Find yields
    ''' Date.MinValue for that end.
    ''' </summary>
    Private Function Get_DataInicioTermo(anoLectivo As Integer) As Tuple(Of Date, Date)
        Dim anoLectivoSrv = New AnoLectivoService
        Dim hrsrv = New HorariosService
        Dim util = New GLOBAL_.UtilService

        ' The earliest and latest dates across periods 1, 2 and 3 bound the school year.
        Dim limPeriodos = anoLectivoSrv.DaDataMinimaMaximaPeriodos({1, 2, 3}.ToList, anoLectivo)
        Dim inicio = limPeriodos.Min
        Dim termo = limPeriodos.Max

        ' Keeps today's month and day but uses anoLectivo as the year. The day is clamped to the
        ' month's length, so day 29 of February becomes 28 in a non-leap year.
        Dim diaPeriodo = New Date(anoLectivo, Now.Month, Math.Min(Now.Day, Date.DaysInMonth(anoLectivo, Now.Month)))
        If Not util.DataEntreLimites(diaPeriodo, inicio, termo) Then
            ' The school year spans two calendar years. For months after August, the date stays in
            ' anoLectivo. From January to August it moves to anoLectivo + 1, so with anoLectivo
            ' 2023 a day in March is placed in 2024.
            Dim ano = If(Now.Month > 8, anoLectivo, anoLectivo + 1)
            diaPeriodo = New Date(ano, Now.Month, Math.Min(Now.Day, Date.DaysInMonth(ano, Now.Month)))
        End If
        ' Asks the timetable service for the nearest following week that has no holidays and has
        ' scheduled lessons, limited to the period bounds.
        Dim datasSemana = hrsrv.DaDatasSemanaPosteriorMaisProximaSemFeriadosEComHorarios(diaPeriodo, inicio, termo)
        Dim dataInicio = datasSemana.Find(Function(x) x.DayOfWeek = DayOfWeek.Monday)
        Dim dataTermo = datasSemana.Find(Function(x) x.DayOfWeek = DayOfWeek.Saturday)

        Return Tuple.Create(dataInicio, dataTermo)
    End Function

    ''' <summary>
    ''' The order of steps matters. Existing rows for the teacher and year are deleted before
    ''' anything is computed, so offers filtered out below are not recreated, and a teacher with no
    ''' offers ends with no rows. A key of 0 is ignored and leaves stored data untouched.
    ''' </summary>
    Private Sub RecalculaCargaHorariaSemanalDocente(pkProfessor As Integer, anoLectivo As Integer, incTurmasConjuntas As Boolean, user As String, inicio As Date, termo As Date, ip As String)
        If pkProfessor = 0 Then Exit Sub
        CleanDataBeforeSync(anoLectivo, pkProfessor)

        Dim disciplinas = Get_DisciplinasDocenteComCarga(pkProfessor, inicio, termo, anoLectivo)

        Dim docentes As New ProfessorCargaHorariumCollection
        If Not incTurmasConjuntas Then
            ' Offers linked to a joint-lesson group are removed by FK_OfertaTurno when joint
            ' classes are excluded.
            Dim fkOfertasTurnoAulasConjuntas = Get_OfertasTurnoAulasConjuntasDocente(pkProfessor, anoLectivo)
            disciplinas = disciplinas.Where(Function(x) Not fkOfertasTurnoAulasConjuntas.Contains(x.FK_OfertaTurno)).ToList()
        End If
        For Each disc In disciplinas
            Dim docente As New ProfessorCargaHorarium
            docente.CargaHoraria = disc.CargaHoraria
            docente.Fk_Disciplina = disc.FK_Disciplina
            docente.Fk_OfertaTurno = disc.FK_OfertaTurno
            docente.Fk_Professor = pkProfessor
            docente.Fk_Turma = disc.FK_Turma
            docentes.Add(docente)
        Next
        ' All new rows are saved together, stamped with the calling user and IP.
        docentes.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Starts from the curricular offers, where CargaHoraria holds the planned weekly load. It then
    ''' counts the teacher's timetable slots within the week that match an offer on discipline,
    ''' shift number, optional-discipline group and class. If an offer has three matching slots in
    ''' the week, its CargaHoraria becomes 3. Offers with no slots keep the planned value.
    ''' </summary>
    Private Function Get_DisciplinasDocenteComCarga(pkProfessor As Integer, inicio As Date, termo As Date, anoLectivo As Integer) As List(Of DTODisciplinaProfessorParaCargaHorariaSemanal)
        Dim util = New GLOBAL_.UtilService

        Dim discs = Get_DisciplinasDocenteComCarga(pkProfessor, anoLectivo)

        Dim dic As New Dictionary(Of Integer, Integer)
        ' The IN lists narrow the query to keys present in the offers. The exact combination of
        ' those keys is checked row by row below.
        Using horarios As DataTable = SQL.Q(BdItem.Ident,
                       DALIDENT.DB.Select(DALIDENT.Horario.Columns.Fk_Disciplina + " FK_Disciplina",
                                 DALIDENT.Horario.Columns.NumeroTurno + " Turno",
                                 DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar + " FK_GrupoOpcaoDisciplinar",
                                 DALIDENT.Horario.Columns.Fk_Turma + " FK_Turma"
                                 ).From(DALIDENT.Horario.Schema).BuildSqlStatement() +
                       " WHERE " + DALIDENT.Horario.Columns.Fk_Turma + " IN " + GLOBAL_.UtilService.BuildIN(discs.Select(Function(x) x.FK_Turma), "") +
                       " AND " + util.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "inicio", "termo") +
                       " AND " + DALIDENT.Horario.Columns.Fk_Disciplina + " IN " + GLOBAL_.UtilService.BuildIN(discs.Select(Function(x) x.FK_Disciplina), "") +
                       " AND " + DALIDENT.Horario.Columns.NumeroTurno + " IN " + GLOBAL_.UtilService.BuildIN(discs.Select(Function(x) x.Turno), "") +
                       " AND " + DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar + " IN " + GLOBAL_.UtilService.BuildIN(discs.Select(Function(x) x.FK_GrupoOpcaoDisciplinar), "") +
                       " AND " + DALIDENT.Horario.Columns.Fk_Professor + " = @pkProfessor",
                                               SQL.Parameter("inicio", inicio.Date), SQL.Parameter("termo", termo.Date), SQL.Parameter("pkProfessor", pkProfessor))
            For Each row As DataRow In horarios.Rows
                ' Each slot adds one to the count of every offer matching all four keys. The count
                ' is kept per FK_OfertaTurno.
                For Each disc In discs.Where(Function(x) x.FK_Disciplina = DataRows.Try(row, "FK_Disciplina", 0) AndAlso x.Turno = DataRows.Try(row, "Turno", 0) AndAlso x.FK_GrupoOpcaoDisciplinar = DataRows.Try(row, "FK_GrupoOpcaoDisciplinar", 0) AndAlso x.FK_Turma = DataRows.Try(row, "FK_Turma", 0))
                    Dim c = Dictionaries.Try(dic, disc.FK_OfertaTurno, 0)
                    dic(disc.FK_OfertaTurno) = c + 1
                Next
            Next
        End Using

        For Each kvp In dic
            ' The count is written onto every offer that shares the FK_OfertaTurno.
            For Each disc In discs.Where(Function(x) x.FK_OfertaTurno = kvp.Key)
                disc.CargaHoraria = kvp.Value
            Next
        Next

        Return discs
    End Function

    ''' <summary>
    ''' Lists the teacher's offers in classes of the given school year, one DISTINCT row per
    ''' combination. The column aliases match the DTO property names used by the callers, so they
    ''' must be kept when columns change.
    ''' </summary>
    Private Function Get_DisciplinasDocenteComCarga(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTODisciplinaProfessorParaCargaHorariaSemanal)
        Return GLOBAL_.UtilService.ToTypedList(Of DTODisciplinaProfessorParaCargaHorariaSemanal)(
                    DB.Select("DISTINCT " + OfertaProfessor.Columns.Fk_Professor + " FK_Professor",
                              OfertaCurricular.Columns.Fk_Turma + " FK_Turma",
                              MatrizCurricular.Columns.Fk_Disciplina + " FK_Disciplina",
                              OfertaTurno.Columns.Pk_OfertaTurno + " FK_OfertaTurno",
                              OfertaCurricular.Columns.CargaHorariaSemanal + " CargaHoraria",
                              OfertaTurno.Columns.Numero + " Turno",
                              MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " FK_GrupoOpcaoDisciplinar"
                              ).From(OfertaProfessor.Schema) _
                   .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                   .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                   .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                   .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                   .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                   .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                   .ExecuteDataSet() _
                   .Tables(0))
    End Function

    ''' <summary>
    ''' Deletes through a join on Turma, so only the load rows whose class belongs to anoLectivo are
    ''' removed. The teacher's rows for other years remain.
    ''' </summary>
    Private Sub CleanDataBeforeSync(anoLectivo As Integer, pkProfessor As Integer)
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "DELETE " + Tables.ProfessorCargaHorarium +
                                                                        " FROM " + Tables.ProfessorCargaHorarium +
                                                                        " JOIN " + Tables.Turma + " ON " + ProfessorCargaHorarium.Columns.Fk_Turma + " = " + Turma.Columns.Pk_Turma +
                                                                        " WHERE " + Turma.Columns.AnoLectivo + " = @anoLectivo" +
                                                                        " AND " + ProfessorCargaHorarium.Columns.Fk_Professor + " = @pkProfessor",
                     SQL.Parameter("anoLectivo", anoLectivo), SQL.Parameter("pkProfessor", pkProfessor))
    End Sub

    ''' <summary>
    ''' Returns the distinct offer-shift keys of this teacher's offers in the school year that
    ''' appear in a joint-lesson group. The inner join on GrupoAulasConjunta drops all other offers.
    ''' </summary>
    Private Function Get_OfertasTurnoAulasConjuntasDocente(pkProfessor As Integer, anoLectivo As Integer) As List(Of Integer)
        Return DB.Select(OfertaTurno.Columns.Pk_OfertaTurno + " Pk_OfertaTurno").From(OfertaProfessor.Schema) _
              .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
              .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
              .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
              .InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn) _
              .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
              .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
              .ExecuteDataSet() _
              .Tables(0) _
              .Distinct("Pk_OfertaTurno")
    End Function
End Class
End Namespace
