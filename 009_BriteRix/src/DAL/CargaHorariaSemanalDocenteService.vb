' Rebuilds the ProfessorCargaHorarium rows that hold a teacher's weekly lesson load for a school
' year. The public methods pick one reference week inside the lective periods. The private routine
' then deletes the teacher's rows for that year, lists the teacher's assignments and counts each
' offer's HorarioData lessons in that week. It can also drop offers tied to joint-class groups
' before batch-saving, and because deletion always comes first, a rerun replaces rows rather than
' adding them.
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
Public Class CargaHorariaSemanalDocenteService
    ''' <summary>
    ''' Recalculates each teacher returned for the school and year, always excluding joint-class
    ''' offers; every call does its own delete and save, so an exception stops the loop with earlier
    ''' teachers already updated.
    ''' </summary>
    Sub RecalculaCargaCurricularSemanalDocentes(ByVal pkEscola As Integer, ByVal anoLectivo As Integer, ByVal user As String)

        Dim pserv = New ProfessorService
        Dim t = pserv.DaListaProfessoresAnoLectivo(anoLectivo, pkEscola)

        For Each r As DataRow In t.Rows

            RecalculaCargaCurricularSemanalDocente(r("IDProfessor"), anoLectivo, False, user)

        Next

    End Sub

    ''' <summary>
    ''' incTurmasConjuntas decides whether offers in joint-class groups keep a load row.
    ''' </summary>
    Sub RecalculaCargaCurricularSemanalDocente(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer, ByVal incTurmasConjuntas As Boolean, ByVal user As String)

        Dim serv = New AnoLectivoService
        Dim servHorario = New HorariosService

        Dim servUtil = New UtilService

        ' Obter data minima e máxima letivos -- Não contabilizar aulas fora dos períodos letivos
        Dim prdLst = serv.DaDataMinimaMaximaPeriodos((New Integer() {1, 2, 3}).ToList, anoLectivo)
        ' If the year has no events of types 1, 2 or 3, Min on the empty list throws
        ' InvalidOperationException before anything is deleted.
        Dim inicioPeriodos = prdLst.Min
        Dim inicioTermo = prdLst.Max

        Dim dateFinder As Date
        ' Today's month and day are placed in anoLectivo, and the day is clamped to the month's
        ' length, so 29 February in a non-leap anoLectivo becomes the 28th.
        dateFinder = New Date(anoLectivo, Now().Month, Math.Min(Now().Day, Date.DaysInMonth(anoLectivo, Now().Month)))

        ' Outside the range, September to December stay in anoLectivo and other months move to the
        ' next year: with anoLectivo 2020 on 15 March and periods running September 2020 to June
        ' 2021, 2020-03-15 becomes 2021-03-15.
        If Not servUtil.DataEntreLimites(dateFinder, inicioPeriodos, inicioTermo) Then
            Dim ano As Integer
            ano = If(Now().Month > 8, anoLectivo, anoLectivo + 1)
            dateFinder = New Date(ano, Now().Month, Math.Min(Now().Day, Date.DaysInMonth(ano, Now().Month)))
        End If


        Dim daysLst = servHorario.DaDatasSemanaPosteriorMaisProximaSemFeriadosEComHorarios(
                            dateFinder,
                            inicioPeriodos,
                            inicioTermo)

        ' The range runs from the Monday to the Saturday of the week of the first non-Sunday day
        ' in the list, even when either of those days is a holiday. Sunday is never counted.
        Dim refDay = daysLst.Find(Function(x) x.DayOfWeek <> DayOfWeek.Sunday)
        ' DayOfWeek.Monday is 1, so a Wednesday (3) gives AddDays(-2) and a Saturday (6) gives
        ' AddDays(-5), both landing on that week's Monday.
        Dim startDate = refDay.AddDays(DayOfWeek.Monday - refDay.DayOfWeek)
        Dim endDate = startDate.AddDays(5)

        RecalculaCargaHorariaSemanalDocente(pkProfessor,
                                            anoLectivo,
                                            incTurmasConjuntas,
                                            user,
                                            startDate,
                                            endDate)

    End Sub


#Region " CargaHorariaSemanalDocente Activity "

    Private Sub RecalculaCargaHorariaSemanalDocente(ByVal pkProfessor As Integer,
                                              ByVal anoLectivo As Integer,
                                              ByVal incTurmasConjuntas As Boolean,
                                              ByVal user As String,
                                              ByVal inicio As Date,
                                              ByVal termo As Date)

        ' A zero teacher key returns before anything is deleted or saved.
        If pkProfessor = 0 Then Exit Sub

        ' Existing rows for this teacher and year are removed first by a separate raw statement,
        ' so they are gone even when the new list turns out empty.
        CleanDataBeforeSync(anoLectivo, pkProfessor)

        Dim disLst = Get_DisciplinasDocenteComCarga(pkProfessor, inicio, termo, anoLectivo)

        ' Criar Colecção de objectos ProfessorCargaHoraria
        ' Inserir turmas seleccionadas na bd
        ' DELETARSE EXISTIREM DADOS PARA O ANO LECTIVO CORRENTE E PARA O PROFESSOR, ANTES DO INSERT
        Dim pch = New ProfessorCargaHorariumCollection
        Dim phc As ProfessorCargaHorarium

        ' When joint classes are excluded, any assignment whose offer belongs to one of this
        ' teacher's GrupoAulasConjunta rows is dropped and gets no row.
        If Not incTurmasConjuntas Then
            Dim ofertaLst = Get_OfertasTurnoAulasConjuntasDocente(pkProfessor, anoLectivo)
            disLst = disLst.Where(Function(x) Not ofertaLst.Contains(x.FK_OfertaTurno)).ToList
        End If

        For Each dis In disLst

            phc = New ProfessorCargaHorarium

            phc.CargaHoraria = dis.CargaHoraria
            phc.Fk_Disciplina = dis.FK_Disciplina
            phc.Fk_OfertaTurno = dis.FK_OfertaTurno
            phc.Fk_Professor = pkProfessor
            phc.Fk_Turma = dis.FK_Turma

            pch.Add(phc)
        Next

        pch.BatchSave(Left(user, 50))
    End Sub

    ''' <summary>
    ''' Starts from the teacher's assignments, all with CargaHoraria 0, and sets an offer's load to
    ''' the number of HorarioData rows dated between inicio and termo. For example, an offer with
    ''' four such rows gets 4, and offers with none keep 0.
    ''' </summary>
    Private Function Get_DisciplinasDocenteComCarga(ByVal pkProfessor As Integer,
                                                ByVal inicio As Date,
                                                ByVal termo As Date,
                                                ByVal anoLectivo As Integer) As List(Of DTODisciplinaProfessorParaCargaHorariaSemanal)

        Dim lst = Get_DisciplinasDocenteComCarga(pkProfessor, anoLectivo)

        If lst.Count = 0 Then Return lst

        Dim turmas = From dtd In lst Select dtd.FK_Turma
        Dim dist = From dtd In lst Select dtd.FK_OfertaTurno

        Dim dt = DB.Select(HorarioData.Columns.Fk_OfertaTurno & " Fk_OfertaTurno").
                  From(HorarioData.Schema).
                  Where(HorarioData.Columns.Data).IsBetweenAnd(inicio, termo).
                  And(HorarioData.Columns.Fk_OfertaTurno).In(dist).
                  And(HorarioData.Columns.Fk_Turma).In(turmas).
                  ExecuteDataSet.Tables(0)

        ' dist is reused: from here on it holds only the distinct offer keys that have lessons in
        ' the range.
        dist = dt.Distinct("Fk_OfertaTurno")


        If dist.Count > 0 Then
            For Each dd In lst
                dd.CargaHoraria = 0
            Next
        End If

        Dim cargaHoraria As DataRow()
        Dim pch As DTODisciplinaProfessorParaCargaHorariaSemanal


        For Each ofTurno In dist

            cargaHoraria = dt.Select("Fk_OfertaTurno = " & ofTurno)
            ' The count goes to the first list entry with that offer; any later entry sharing the
            ' offer keeps its previous value.
            pch = lst.Find(Function(p) p.FK_OfertaTurno = ofTurno)

            If pch Is Nothing Then
                'nada
            Else
                pch.CargaHoraria = cargaHoraria.Length
            End If

        Next

        Return lst
    End Function

    ''' <summary>
    ''' Joins ProfessorTurno through OfertaTurno, OfertaCurricular, DistribuicaoCurricular and
    ''' MatrizCurricular to reach class and subject, with Turma supplying the year. CargaHoraria is
    ''' selected as the constant 0, and the aliases match the DTO members that ToTypedList fills.
    ''' </summary>
    Private Function Get_DisciplinasDocenteComCarga(ByVal pkProfessor As Integer,
                                                ByVal anoLectivo As Integer) As List(Of DTODisciplinaProfessorParaCargaHorariaSemanal)

        Dim dt = DB.Select("DISTINCT " & ProfessorTurno.Columns.Fk_Professor & " FK_Professor",
                           OfertaCurricular.Columns.Fk_Turma & " FK_Turma",
                           MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina",
                           OfertaTurno.Columns.Pk_OfertaTurno & " FK_OfertaTurno",
                           "0" & " AS CargaHoraria").
            From(ProfessorTurno.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(pkProfessor).
            And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
            ExecuteDataSet.Tables(0)


        Return UtilService.ToTypedList(Of DTODisciplinaProfessorParaCargaHorariaSemanal)(dt)

    End Function

    ''' <summary>
    ''' Deletes the teacher's ProfessorCargaHorarium rows whose class belongs to the year, joining
    ''' Turma to reach AnoLectivo. Both integers are concatenated into the SQL text, which runs on
    ''' the SubSonicProvider default connection through SQL.X.
    ''' </summary>
    Private Sub CleanDataBeforeSync(ByVal anoLectivo As Integer, ByVal pkProfessor As Integer)
        Dim connStr As String = DataService.GetInstance("SubSonicProvider").DefaultConnectionString

        Dim c = "" & _
               "DELETE " & Tables.ProfessorCargaHorarium & " FROM " & Tables.ProfessorCargaHorarium & _
               " JOIN " & Tables.Turma & " ON " & _
                   ProfessorCargaHorarium.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma & _
               " WHERE " & _
                   Turma.Columns.AnoLectivo & " = " & anoLectivo & " AND " & _
                   ProfessorCargaHorarium.Columns.Fk_Professor & " = " & pkProfessor


        SQL.X(connStr, c)

    End Sub

    ''' <summary>
    ''' Returns the distinct offer keys of the teacher's ProfessorTurno rows for the year that a
    ''' GrupoAulasConjunta references through Fk_OfertaTurnoProfessor; the inner join drops
    ''' assignments that are in no joint group.
    ''' </summary>
    Private Function Get_OfertasTurnoAulasConjuntasDocente(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer) As List(Of Integer)
        Dim dt = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno").
             From(ProfessorTurno.Schema).
             InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn).
             InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
             InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
             InnerJoin(GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn,
                       ProfessorTurno.Pk_ProfessorTurnoColumn).
             Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(pkProfessor).
             And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
             ExecuteDataSet.Tables(0).Distinct("Pk_OfertaTurno")

        Return dt

    End Function

#End Region

End Class
End Namespace
