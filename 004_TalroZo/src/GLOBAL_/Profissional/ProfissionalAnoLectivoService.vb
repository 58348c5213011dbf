' Reads school-year (AnoLectivo) rows through the DAL query builder and turns them into year
' numbers, start and end limits, period numbers and period date ranges, and reads or rewrites the
' lesson-time slots of classes. Most methods are shared and stateless, each running its own query,
' while the instance methods near the end update class data and need an instance. Year limits here
' are built from P1DataInicio to P3DataFim, with Date.MinValue in place of a missing date and an
' empty AnoLectivoComLimites for a missing year. Date lookups go through DaAnoLectivosEntreDatas,
' class-specific limits through AnoLetivoService.GetDatasLimitesDaTurma, and slot saving through
' DAL.AnoLectivoService.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix

Namespace GLOBAL_.Profissional
Public Class ProfissionalAnoLectivoService

    ''' <summary>
    ''' Returns the distinct year numbers held for one school, newest first as ordered by the query;
    ''' a school with no rows gives whatever dt.Distinct yields for an empty table.
    ''' </summary>
    Public Shared Function DaListaAnosLectivosInteiro(pkEscola As Integer) As List(Of Integer)
        Dim dt As DataTable = DAL.DB.Select("Distinct " & DAL.AnoLectivo.Columns.Ano).From(DAL.AnoLectivo.Schema) _
               .Where(DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
               .OrderDesc(DAL.AnoLectivo.Columns.Ano) _
               .ExecuteDataSet.Tables(0)

        Return dt.Distinct(DAL.AnoLectivo.Columns.Ano)
    End Function
    ''' <summary>
    ''' Picks the highest year whose span touches the range; because the helper returns a single 0
    ''' when nothing matches, the result is 0 for "no year", which DaPeriodoPelaData treats as its
    ''' stop case.
    ''' </summary>
    Public Shared Function DaAnoLectivoEntreDatas(dataInicio As Date, dataTermo As Date) As Integer
        Dim l As IEnumerable(Of Integer) = DaAnoLectivosEntreDatas(dataInicio, dataTermo)
        Return l.GetMax(0)
    End Function
    ''' <summary>
    ''' A year matches when its span overlaps the range: it starts on or before dataTermo and ends
    ''' on or after dataInicio, both compared on the date part only. For a year running from day 10
    ''' to day 200, a range of day 190 to day 220 matches, while day 201 to day 220 does not.
    ''' </summary>
    Public Shared Function DaAnoLectivosEntreDatas(dataInicio As Date, dataTermo As Date) As IEnumerable(Of Integer)
        Dim dt As DataTable = DAL.DB.Select(DAL.AnoLectivo.Columns.Ano).From(DAL.AnoLectivo.Schema) _
               .Where(DAL.AnoLectivo.P1DataInicioColumn).IsLessThanOrEqualTo(dataTermo.Date) _
               .And(DAL.AnoLectivo.P3DataFimColumn).IsGreaterThanOrEqualTo(dataInicio.Date) _
               .OrderDesc(DAL.AnoLectivo.Columns.Ano) _
               .ExecuteDataSet().Tables(0)
        ' An empty result becomes a one-element array holding 0 rather than an empty sequence, so
        ' callers taking a maximum get 0 instead of having no value.
        If dt.Rows.Count = 0 Then Return New Integer(0) {}

        Return dt.Distinct(DAL.AnoLectivo.Columns.Ano)
    End Function

    Public Shared Function GetAnoLectivoAtivo(idEscola As Integer) As Integer
        Return (New DAL.AnoLectivoService).AnoLetivoInteiro(idEscola)
    End Function
    ''' <summary>
    ''' With no class (idTurma 0) the limits come from the active year of the E_PROFISSIONAL
    ''' application; any other id defers to the class's own limits.
    ''' </summary>
    Public Shared Function GetDatasLimitesDoAnoLectivoAtivo(idTurma As Integer) As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
        If idTurma = 0 Then
            Return GetDatasLimitesDoAnoLectivo(New DAL.AnoLectivoService().DaPKAnoLectivoActivo(AppItem.E_PROFISSIONAL))
        Else
            Return AnoLetivoService.GetDatasLimitesDaTurma(AppItem.E_PROFISSIONAL, idTurma)
        End If
    End Function
    Public Shared Function GetDatasLimitesDoAnoLectivoAtivo() As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
        Return GetDatasLimitesDoAnoLectivo(New DAL.AnoLectivoService().DaPKAnoLectivoActivo(AppItem.E_PROFISSIONAL))
    End Function
    ''' <summary>
    ''' An unknown id gives an empty AnoLectivoComLimites; a known year with either boundary unset
    ''' gets Date.MinValue for that boundary instead.
    ''' </summary>
    Public Shared Function GetDatasLimitesDoAnoLectivo(idAnoLectivo As Integer) As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
        Dim al As New DAL.AnoLectivo(idAnoLectivo)
        If al.IsNew Then Return New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
        Return New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites(al.Ano, If(al.P1DataInicioHasValue, al.P1DataInicio, Date.MinValue), If(al.P3DataFimHasValue, al.P3DataFim, Date.MinValue))

    End Function
    ''' <summary>
    ''' Same split as GetDatasLimitesDoAnoLectivoAtivo, but with no class the year is chosen by its
    ''' number instead of by the active flag.
    ''' </summary>
    Public Shared Function GetDatasLimitesDoAnoLectivoInteiro(anoLetivo As Integer, idTurma As Integer) As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
        '1- Retorna datas do ano Lectivo
        If idTurma = 0 Then Return GetDatasLimitesDoAnoLectivoInteiro(anoLetivo)
        '2- Verifica o ano letivo nas turmas
        Return AnoLetivoService.GetDatasLimitesDaTurma(AppItem.E_PROFISSIONAL, idTurma)
    End Function

    ''' <summary>
    ''' Looks the year up by number only, with no school filter, and builds the limits from the
    ''' first returned row; each column falls back to 0 or Date.MinValue when it cannot be read.
    ''' </summary>
    Public Shared Function GetDatasLimitesDoAnoLectivoInteiro(anoLetivo As Integer) As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
        Dim dt As DataTable = DAL.DB.Select(DAL.AnoLectivo.Columns.Ano, DAL.AnoLectivo.Columns.P1DataInicio, DAL.AnoLectivo.Columns.P3DataFim).From(DAL.AnoLectivo.Schema) _
               .Where(DAL.AnoLectivo.AnoColumn).IsEqualTo(anoLetivo).ExecuteDataSet().Tables(0)
        If dt.Rows.Count = 0 Then Return New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites

        With dt.Rows(0)
            Return New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites _
                (MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(dt.Rows(0), DAL.AnoLectivo.Columns.Ano, 0),
                 MilaLia.Core.Extensions.Data.DataRows.Try(Of Date)(dt.Rows(0), DAL.AnoLectivo.Columns.P1DataInicio, Date.MinValue),
                 MilaLia.Core.Extensions.Data.DataRows.Try(Of Date)(dt.Rows(0), DAL.AnoLectivo.Columns.P3DataFim, Date.MinValue))
        End With

    End Function
    ''' <summary>
    ''' Returns the start and end of the year's active period as worked out by
    ''' UtilService.GetDatasPeriodo from all three period ranges; an unknown year gives a pair of
    ''' Date.MinValue.
    ''' </summary>
    Public Shared Function GetInicioTermoPeriodoAtivo(anoLetivo As Integer) As Tuple(Of Date, Date)
        Dim al As New DAL.AnoLectivo(DAL.AnoLectivo.Columns.Ano, anoLetivo)
        If al.IsNew Then Return New Tuple(Of Date, Date)(Date.MinValue, Date.MinValue)
        Return UtilService.GetDatasPeriodo(al.PeriodoActivo, al.P1DataInicio, al.P1DataFim, al.P2DataInicio, al.P2DataFim, al.P3DataInicio, al.P3DataFim)
    End Function
    ''' <summary>
    ''' Finds the year whose span from P1DataInicio to P3DataFim contains the date; with the
    ''' descending order, if two years contain it the higher year number is the one returned. No
    ''' match leaves r as the empty default.
    ''' </summary>
    Public Shared Function DaDatasLimitesDoAnoLectivoPelaData(data As Date) As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites

        Dim r As New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites

        Dim dt As DataTable = DAL.DB.Select(DAL.AnoLectivo.Columns.Ano, DAL.AnoLectivo.Columns.P1DataInicio, DAL.AnoLectivo.Columns.P3DataFim).From(DAL.AnoLectivo.Schema) _
               .Where(DAL.AnoLectivo.P1DataInicioColumn).IsLessThanOrEqualTo(data.Date) _
               .And(DAL.AnoLectivo.P3DataFimColumn).IsGreaterThanOrEqualTo(data.Date) _
               .OrderDesc(DAL.AnoLectivo.Columns.Ano) _
                .ExecuteDataSet().Tables(0)

        If dt.Rows.Count = 0 Then Return r
        With dt.Rows(0)
            r.AnoLectivo = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(dt.Rows(0), DAL.AnoLectivo.Columns.Ano, 0)
            r.Inicio = MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(dt.Rows(0), DAL.AnoLectivo.Columns.P1DataInicio, Date.MinValue)
            r.Termo = MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(dt.Rows(0), DAL.AnoLectivo.Columns.P3DataFim, Date.MinValue)
        End With
        Return r
    End Function

    ''' <summary>
    ''' Loads one lesson-time row by its key and copies its key, hours and slot number into a DTO.
    ''' </summary>
    Public Shared Function DaTempoLetivo(pkTempoLetivo As Integer) As DALDTOs.DTOTempoLectivo

        Dim tlt As New DAL.AnoLectivoTempoLectivoTurma(pkTempoLetivo)
        Return New DALDTOs.DTOTempoLectivo(tlt.Pk_AnoLectivoTempoLectivo, tlt.HoraInicio, tlt.HoraTermo, tlt.Tempo)

    End Function
    ''' <summary>
    ''' Reads only the slot number through a parameterised query against the E_PROFISSIONAL
    ''' database.
    ''' </summary>
    Public Shared Function DaNumeroTempoLetivo(pkTempoLetivo As Integer) As Integer
        Return MilaLia.Core.SQL.S(Of Integer)(BdItem.E_PROFISSIONAL, "SELECT Tempo FROM D_AnoLectivoTempoLectivoTurma WHERE PK_AnoLectivoTempoLectivo = @pk", MilaLia.Core.SQL.Parameter(Of Integer)("pk", pkTempoLetivo))
    End Function

    ''' <summary>
    ''' Returns the key of the first slot that matches school, year, class and, when given, the
    ''' exact hours, taking the earliest by start and end hour; -1 signals that none matched.
    ''' </summary>
    Public Shared Function DaPKAnoLectivoTempoLectivo(FK_Escola As Integer, AnoLectivo As Integer, FKTurma As Integer, HoraInicio As String, HoraTermo As String) As Integer
        Dim l As IEnumerable(Of DALDTOs.DTOTempoLectivo) = DaListaTemposLectivos(FK_Escola, AnoLectivo, FKTurma, HoraInicio, HoraTermo)
        If l.HasItems() Then
            Return l.First.PK_TempoLectivo
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Slots are tied to a year through a join on the year key, so the filter uses the year number
    ''' and school. Blank HoraInicio or HoraTermo leaves that hour unfiltered. A year of 0 or less
    ''' returns Nothing, while a valid year with no rows returns an empty list, so callers must
    ''' handle both.
    ''' </summary>
    Public Shared Function DaListaTemposLectivos(FK_Escola As Integer, AnoLectivo As Integer, FKTurma As Integer, HoraInicio As String, HoraTermo As String) As IEnumerable(Of DALDTOs.DTOTempoLectivo)
        If AnoLectivo <= 0 Then Return Nothing
        Dim q As SubSonic.SqlQuery = DAL.DB.Select(DAL.AnoLectivoTempoLectivoTurma.Columns.Pk_AnoLectivoTempoLectivo, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo, DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo).From(DAL.AnoLectivoTempoLectivoTurma.Schema) _
            .InnerJoin(DAL.AnoLectivo.Pk_AnoLectivoColumn, DAL.AnoLectivoTempoLectivoTurma.Fk_AnoLectivoColumn).Where(DAL.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo) _
            .And(DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(FK_Escola).And(DAL.AnoLectivoTempoLectivoTurma.Columns.Fk_TurmaSeAplicavel).IsEqualTo(FKTurma)
        ' The query object is reassigned so that each optional condition is appended to the same
        ' WHERE chain.
        If Not String.IsNullOrWhiteSpace(HoraInicio) Then q = q.And(DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio).IsEqualTo(HoraInicio)
        If Not String.IsNullOrWhiteSpace(HoraTermo) Then q = q.And(DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo).IsEqualTo(HoraTermo)
        Dim dt As DataTable = q.OrderAsc(DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo).ExecuteDataSet().Tables(0)
        If dt.Rows.Count = 0 Then Return New List(Of DALDTOs.DTOTempoLectivo)

        Dim r As New List(Of DALDTOs.DTOTempoLectivo)
        For Each row As DataRow In dt.Rows
            r.Add(New DALDTOs.DTOTempoLectivo(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.Pk_AnoLectivoTempoLectivo, 0),
                                           MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio, ""),
                                           MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo, ""),
                                           MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo, 0)))
        Next
        Return r
    End Function

    ''' <summary>
    ''' Returns the slots whose hours overlap the given interval, compared as strings with strict
    ''' bounds: a stored slot runs into the interval when it starts before HoraTermo and ends after
    ''' HoraInicio. For the interval 08:00–09:00, a slot 08:30–09:20 is kept and a slot 09:00–10:00
    ''' is not, because touching ends do not count.
    ''' </summary>
    Public Shared Function DaListaTemposLectivosEntre(FK_Escola As Integer, AnoLectivo As Integer, FKTurma As Integer, HoraInicio As String, HoraTermo As String) As IEnumerable(Of DALDTOs.DTOTempoLectivo)
        If AnoLectivo <= 0 Then Return Nothing
        Dim dt As DataTable = DAL.DB.Select(DAL.AnoLectivoTempoLectivoTurma.Columns.Pk_AnoLectivoTempoLectivo, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo, DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo).From(DAL.AnoLectivoTempoLectivoTurma.Schema) _
            .InnerJoin(DAL.AnoLectivo.Pk_AnoLectivoColumn, DAL.AnoLectivoTempoLectivoTurma.Fk_AnoLectivoColumn) _
            .Where(DAL.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo) _
            .And(DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(FK_Escola) _
            .And(DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio).IsLessThan(HoraTermo) _
            .And(DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo).IsGreaterThan(HoraInicio) _
            .And(DAL.AnoLectivoTempoLectivoTurma.Columns.Fk_TurmaSeAplicavel).IsEqualTo(FKTurma) _
            .OrderAsc(DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo) _
            .ExecuteDataSet().Tables(0)
        ' Unlike DaListaTemposLectivos, no match here gives Nothing rather than an empty list.
        If dt.Rows.Count = 0 Then Return Nothing

        Dim r As New List(Of DALDTOs.DTOTempoLectivo)
        For Each row As DataRow In dt.Rows
            r.Add(New DALDTOs.DTOTempoLectivo(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.Pk_AnoLectivoTempoLectivo, 0),
                                           MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio, ""),
                                           MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo, ""),
                                           MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(row, DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo, 0)))
        Next
        Return r
    End Function

    ''' <summary>
    ''' Works out the year from the date itself, by giving the same day as both start and end of the
    ''' range, and then finds the period within it.
    ''' </summary>
    Public Shared Function DaPeriodoPelaData(Data As Date) As Integer
        Return DaPeriodoPelaData(Data, DaAnoLectivoEntreDatas(Data, Data))
    End Function

    ''' <summary>
    ''' Loads the year row with school key 1 and the given number, then tests the periods in order
    ''' 1, 2, 3 on date parts only. A period counts only when both of its dates are set, and the
    ''' first range that holds the date wins. Year 0, a missing row or a date in no period all give
    ''' 0.
    ''' </summary>
    Public Shared Function DaPeriodoPelaData(data As Date, AnoLectivo As Integer) As Integer
        If AnoLectivo = 0 Then Return 0
        Dim al As DAL.AnoLectivo = DAL.DB.Select.From(DAL.AnoLectivo.Schema) _
            .Where(DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1) _
            .And(DAL.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo) _
            .ExecuteSingle(Of DAL.AnoLectivo)()
        If al Is Nothing Then Return 0

        Dim r As Integer = 0
        If al.P1DataInicioHasValue AndAlso al.P1DataFimHasValue AndAlso data.Date.IsBetween(al.P1DataInicio.Date, al.P1DataFim.Date) Then
            r = 1
        ElseIf al.P2DataInicioHasValue AndAlso al.P2DataFimHasValue AndAlso data.Date.IsBetween(al.P2DataInicio.Date, al.P2DataFim.Date) Then
            r = 2
        ElseIf al.P3DataInicioHasValue AndAlso al.P3DataFimHasValue AndAlso data.Date.IsBetween(al.P3DataInicio.Date, al.P3DataFim.Date) Then
            r = 3
        End If

        Return r
    End Function

    ''' <summary>
    ''' With no slot (key 0 or less) both ends are the bare date. Otherwise the slot's start and end
    ''' hour strings, read as items 0 and 1 of the returned list, are each joined to the date
    ''' through AddTime.
    ''' </summary>
    Public Shared Function DaDatasInicioTermoDoTempoLectivo(data As Date, fkTempoLectivo As Integer) As Tuple(Of Date, Date)
        Dim s As New DAL.AnoLectivoService

        If fkTempoLectivo <= 0 Then Return Tuple.Create(data.Date, data.Date)
        Dim horaInicio As String
        Dim horaTermo As String
        Dim ht As List(Of String) = s.DaHoraInicioFimTempoLectivo(fkTempoLectivo)
        horaInicio = ht(0)
        horaTermo = ht(1)
        Return Tuple.Create(data.AddTime(horaInicio), data.AddTime(horaTermo))

    End Function

    ''' <summary>
    ''' Maps period numbers 1 to 3 to their start and end dates for the row with school key 1 and
    ''' that year number. A missing row gives an empty dictionary. When the row exists, all three
    ''' keys are filled even if some dates were never set.
    ''' </summary>
    Public Shared Function DaDatasPeriodosAnoLectivo(anoLectivo As Integer) As Dictionary(Of Integer, Tuple(Of Date, Date))
        Dim r As New Dictionary(Of Integer, Tuple(Of Date, Date))

        Dim al As DAL.AnoLectivo =
            DAL.DB.Select.From(DAL.AnoLectivo.Schema) _
                          .Where(DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1) _
                          .And(DAL.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo) _
                          .ExecuteSingle(Of DAL.AnoLectivo)()
        If al Is Nothing Then Return r

        r(1) = Tuple.Create(Of Date, Date)(al.P1DataInicio, al.P1DataFim)
        r(2) = Tuple.Create(Of Date, Date)(al.P2DataInicio, al.P2DataFim)
        r(3) = Tuple.Create(Of Date, Date)(al.P3DataInicio, al.P3DataFim)
        Return r
    End Function

    ''' <summary>
    ''' Returns the key of the year row that has the given number, as loaded by the DAL.AnoLectivo
    ''' constructor.
    ''' </summary>
    Public Shared Function GetIdAnoLetivo(ano As Integer) As Integer
        Return New DAL.AnoLectivo(DAL.AnoLectivo.Columns.Ano, ano).Pk_AnoLectivo
    End Function

    Public Shared Function GetPeriodoAtivoAnoLetivo(ano As Integer) As Integer
        Return New DAL.AnoLectivo(DAL.AnoLectivo.Columns.Ano, ano).PeriodoActivo()
    End Function

    ''' <summary>
    ''' Copies the hours of a named time grid onto every given class. For each class its existing
    ''' slots are first cleared of hours, then refilled by matching slot number against the grid,
    ''' and grid slots the class lacks are added with key 0. Example: a class with slots 1, 2 and 5
    ''' and a grid with 1, 2 and 3 saves 1 and 2 with grid hours, a new slot 3, and slot 5 with
    ''' empty hours.
    ''' </summary>
    Public Sub GuardaTemposLectivosParaTurmas(IDAnoLetivo As Integer, AnoLetivo As Integer, NomeGrelha As String, user As String, lTurmas As List(Of DALDTOs.DTOTurmas))
        Dim lGrelha As List(Of EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.DTO.TempoGrelha) = (New EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.Service).DaListaTemposGrelha(NomeGrelha, AnoLetivo)
        Dim s As New DAL.AnoLectivoService
        For Each t In lTurmas
            Dim idTurma As Integer = t.PK_Turma
            Dim lTemposLectivosDaTurma As List(Of BriteRix.DALDTOs.DTOTemposLectivos) = s.DaListaTemposLectivos(IDAnoLetivo, t.PK_Turma, "ProfissionalAnoLectivoService » GuardaTemposLectivosParaTurmas")
            For Each tt In lTemposLectivosDaTurma
                ' Clearing first means a slot absent from the grid is saved with blank hours
                ' rather than keeping its old ones.
                tt.HoraInicio = ""
                tt.HoraTermo = ""
            Next
            Dim lTemposLectivosNaoExistentes As New List(Of BriteRix.DALDTOs.DTOTemposLectivos)
            For Each tg In lGrelha
                Dim tg1 As Integer = tg.Tempo
                Dim tempoLectivoDaTL As BriteRix.DALDTOs.DTOTemposLectivos = lTemposLectivosDaTurma.FirstOrDefault(Function(x) x.Tempo = tg1)
                If tempoLectivoDaTL Is Nothing Then
                    lTemposLectivosNaoExistentes.Add(New BriteRix.DALDTOs.DTOTemposLectivos(0, IDAnoLetivo, tg1, tg.HoraInicio, tg.HoraTermo))
                Else
                    tempoLectivoDaTL.HoraInicio = tg.HoraInicio
                    tempoLectivoDaTL.HoraTermo = tg.HoraTermo
                End If
            Next
            If lTemposLectivosNaoExistentes.Count > 0 Then
                lTemposLectivosDaTurma.AddRange(lTemposLectivosNaoExistentes)
            End If
            ' Saves the merged list for the class; the audit text is cut to 50 characters by Left.
            s.GravaTemposLectivos(IDAnoLetivo, lTemposLectivosDaTurma, idTurma, Left("Copia_Grelhas - " & user, 50))
        Next
    End Sub

    ''' <summary>
    ''' Returns the PeriodoActivo of the school's year row whose Activo flag is non-zero, as read by
    ''' ExecuteScalar.
    ''' </summary>
    Public Function Get_PeriodoActivo(pkEscola As Integer) As Integer
        Return DAL.DB.Select(DAL.AnoLectivo.Columns.PeriodoActivo) _
            .From(DAL.AnoLectivo.Schema).Where(DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
            .And(DAL.AnoLectivo.Columns.Activo).IsNotEqualTo(0) _
            .ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>
    ''' For every class of the year, fills any of the six period dates still holding the fixed
    ''' placeholder date the code tests for with the matching date from the year row. Only classes
    ''' where at least one date changed are written back, under the given user and ip.
    ''' </summary>
    Public Sub VerificaTurmasSemDatas(anoInt As Integer, user As String, ip As String)

        Dim al As New DAL.AnoLectivo(DAL.AnoLectivo.Columns.Ano, anoInt)
        Dim ts As DAL.TurmaCollection = New DAL.TurmaCollection().Where(DAL.Turma.Columns.AnoLectivo, al.Ano).Load()
        Dim dadosExtraService As IDadosExtraTurmaService = DadosExtraTurmaFactory.GetService(AppItem.E_PROFISSIONAL)
        For Each t As DAL.Turma In ts
            Dim dadosExtra As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = dadosExtraService.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(t.DadosExtra)
            Dim actualiza As Boolean = False
            If dadosExtra.Inicio1P = New Date(1900, 1, 1) Then
                dadosExtra.Inicio1P = al.P1DataInicio
                actualiza = True
            End If
            If dadosExtra.Inicio2P = New Date(1900, 1, 1) Then
                dadosExtra.Inicio2P = al.P2DataInicio
                actualiza = True
            End If
            If dadosExtra.Inicio3P = New Date(1900, 1, 1) Then
                dadosExtra.Inicio3P = al.P3DataInicio
                actualiza = True
            End If
            If dadosExtra.Fim1P = New Date(1900, 1, 1) Then
                dadosExtra.Fim1P = al.P1DataFim
                actualiza = True
            End If
            If dadosExtra.Fim2P = New Date(1900, 1, 1) Then
                dadosExtra.Fim2P = al.P2DataFim
                actualiza = True
            End If
            If dadosExtra.Fim3P = New Date(1900, 1, 1) Then
                dadosExtra.Fim3P = al.P3DataFim
                actualiza = True
            End If
            If actualiza Then
                dadosExtraService.Set(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(t.Pk_Turma, dadosExtra, user, ip)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks the stored period dates of every class in the year against the given ranges, each
    ''' start and end tested against its own period, using IsBetween. Only classes with at least one
    ''' date out of range are returned, keyed by class key and labelled with the name from
    ''' nomeTurmas, or an empty name when none is found.
    ''' </summary>
    Public Function VerificaDatasDoAno(anoLectivo As Integer, inicio1P As Date, fim1P As Date, inicio2P As Date, fim2P As Date, inicio3P As Date, fim3P As Date, anoCurricular123 As Boolean) As Dictionary(Of Integer, DALDTOs.DTOErrosDatasAnoLetivo)

        Dim dt As DataTable = DAL.DB.Select(DAL.Turma.Columns.Pk_Turma, DAL.Turma.Columns.DadosExtra) _
            .From(DAL.Turma.Schema).Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .OrderAsc(DAL.Turma.Columns.Fk_Ano, DAL.Turma.Columns.Designacao) _
            .ExecuteDataSet.Tables(0)

        Dim r As New Dictionary(Of Integer, DALDTOs.DTOErrosDatasAnoLetivo)

        ' Names are built once for all class keys of the year, so the loop does only dictionary
        ' lookups.
        Dim nomeTurmas As Dictionary(Of Integer, String) = EnsinoBasico.UtilService.HashNomesTurmasProfissional(dt.Distinct(DAL.Turma.Columns.Pk_Turma), True, anoCurricular123, " - ", "")
        Dim dadosExtra As New DadosExtraTurmaService

        For Each dr As DataRow In dt.Rows
            Dim pkTurma As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(dr, DAL.Turma.Columns.Pk_Turma, 0)
            Dim dadosExtraTurma As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = dadosExtra.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, DAL.Turma.Columns.DadosExtra, ""))
            Dim d As New DALDTOs.DTOErrosDatasAnoLetivo
            d.Inicio1PErrada = Not dadosExtraTurma.Inicio1P.IsBetween(inicio1P, fim1P)
            d.Fim1PErrada = Not dadosExtraTurma.Fim1P.IsBetween(inicio1P, fim1P)
            d.Inicio2PErrada = Not dadosExtraTurma.Inicio2P.IsBetween(inicio2P, fim2P)
            d.Fim2PErrada = Not dadosExtraTurma.Fim2P.IsBetween(inicio2P, fim2P)
            d.Inicio3PErrada = Not dadosExtraTurma.Inicio3P.IsBetween(inicio3P, fim3P)
            d.Fim3PErrada = Not dadosExtraTurma.Fim3P.IsBetween(inicio3P, fim3P)

            If Not d.HasProblems Then
            Else
                d.Turma = MilaLia.Core.Extensions.Collections.Dictionaries.Try(Of Integer, String)(nomeTurmas, pkTurma, "")
                r(pkTurma) = d
            End If
        Next

        Return r
    End Function

    ''' <summary>
    ''' Hands the new period ranges and the flagged classes to AnoLetivoService, fixing the
    ''' application to E_PROFISSIONAL.
    ''' </summary>
    Public Sub ReajustaDatasNasTurmas(inicio1P As Date, fim1P As Date, inicio2P As Date, fim2P As Date, inicio3P As Date, fim3P As Date, lTurmas As Dictionary(Of Integer, DALDTOs.DTOErrosDatasAnoLetivo), user As String, ip As String)
        Dim s As New AnoLetivoService
        s.ReajustaDatasNasTurmas(inicio1P, fim1P, inicio2P, fim2P, inicio3P, fim3P, lTurmas, AppItem.E_PROFISSIONAL, user, ip)
    End Sub

End Class
End Namespace
