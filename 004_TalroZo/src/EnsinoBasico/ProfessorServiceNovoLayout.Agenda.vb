' Reads teacher agenda entries (ProfessorAgenda rows joined to their Disciplina) for a class or a
' teacher, for one day or a date range, and turns each row into a DTO list. It also saves one
' agenda entry back. The day view for a class goes further: it merges the class's lesson periods
' with the agenda rows and can add timetable activities before sorting by start time. The read
' methods either use the SubSonic query chain directly or build a SELECT with it and append a
' hand-written WHERE that takes named parameters. None of them share state, so they can be called
' in any order.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports i9.Services
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout

    ''' <summary>
    ''' Builds a single day's view for a class. First it adds one placeholder per lesson period.
    ''' Then it adds one entry per agenda row, which gets the period label and discipline name when
    ''' its times match a period exactly. When comHorario is set, it fills empty activities from the
    ''' timetable. Placeholders are never removed, so a period that has a matching agenda row
    ''' appears twice in the result.
    ''' </summary>
    Public Function DaDadosAgendaEHorarioProfessorDia(dia As Date, pkTurma As Integer, pkAnoLectivo As Integer, inicioPriPeriodo As Date, fimTerPeriodo As Date, comHorario As Boolean) As List(Of DTOAgendaProfessor)
        Dim DadosTpsLectivosTurma As List(Of DTOTempoLectivoTurma) = (New TurmaServiceNovoLayout).DaTemposLectivosTurma(pkTurma, False)
        ' Periods with an empty start time are dropped because they can be neither matched nor
        ' ordered on the timeline.
        Dim templetivosfiltrados As List(Of DTOTempoLectivoTurma) = DadosTpsLectivosTurma.Where(Function(x)
                                                                                                   Return x.HoraInicio <> ""
                                                                                               End Function).ToList
        Dim lista As New List(Of DTOAgendaProfessor)


        ' Data is compared with dia as passed, time of day included. The other day queries instead
        ' go through SQLDateEqual with dia.Date.
        Using dtAgenda As DataTable = DB.SELECT(ProfessorAgenda.Columns.HoraInicio & " HoraInicio",
                                                ProfessorAgenda.Columns.HoraTermo & " HoraTermo",
                                                          ProfessorAgenda.Columns.Pk_ProfessorAgenda & " Pk_ProfessorAgenda",
                                                          Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                                          ProfessorAgenda.Columns.Fk_Professor & " Fk_Professor",
                                                          ProfessorAgenda.Columns.Fk_Disciplina & " Fk_Disciplina",
                                                          ProfessorAgenda.Columns.BloqueiaDia & " BloqueiaDia",
                                                          ProfessorAgenda.Columns.Descricao & " Descricao").
                                                    From(ProfessorAgenda.Schema).
                                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorAgenda.Fk_DisciplinaColumn).
                                                    Where(ProfessorAgenda.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                                    And(ProfessorAgenda.Columns.Data).IsEqualTo(dia).
                                                    OrderAsc(Disciplina.Columns.NomeExtenso).
                                                    ExecuteDataSet.Tables(0)


            ' Each placeholder is labelled from the period number, so period 3 becomes "3º T". It
            ' has no discipline, the flag false and zero keys, and it keeps the period's start and
            ' end times.
            For Each DtpLectivoFiltrado In templetivosfiltrados
                lista.Add(New DTOAgendaProfessor(DtpLectivoFiltrado.Tempo & "º T", "", False, 0, 0, 0, "", DtpLectivoFiltrado.HoraInicio, DtpLectivoFiltrado.HoraTermo))
            Next
            For Each item As DataRow In dtAgenda.Rows

                ' Times stay strings throughout. Missing values become "", which matches no
                ' filtered period because those all have a non-empty start.
                Dim horainicio As String = item.Try("HoraInicio", "")
                Dim horatermo As String = item.Try("HoraTermo", "")

                ' The match is an exact string comparison on both start and end. "08:00"–"08:45"
                ' matches only a period stored with exactly those two strings, so "8:00" or a
                ' different end time falls into the unmatched branch.
                Dim horanormal As DTOTempoLectivoTurma = templetivosfiltrados.Find(
                   Function(x)
                       Return x.HoraInicio = horainicio AndAlso x.HoraTermo = horatermo
                   End Function)


                ' An unmatched row keeps its discipline, professor and agenda keys, description
                ' and times, but gets an empty label and an empty discipline name. The third
                ' argument is true for any saved row, since its key is above zero.
                If horanormal Is Nothing Then

                    ' "FK_Disciplina" and "FK_Professor" differ in case from the aliases in the
                    ' SELECT. DataTable column lookup by name falls back to a case-insensitive
                    ' match, so they still resolve.
                    lista.Add(New DTOAgendaProfessor("", "", item.Try("Pk_ProfessorAgenda", 0) > 0,
                                                     item.Try("FK_Disciplina", 0), item.Try("FK_Professor", 0), item.Try("Pk_ProfessorAgenda", 0),
                                                     item.Try("Descricao"),
                                                     item.Try("HoraInicio", ""),
                                                     item.Try("HoraTermo", "")))
                Else


                    lista.Add(New DTOAgendaProfessor(horanormal.Tempo & "º T", item.Try("NomeExtenso"), item.Try("Pk_ProfessorAgenda", 0) > 0,
                                                     item.Try("FK_Disciplina", 0), item.Try("FK_Professor", 0), item.Try("Pk_ProfessorAgenda", 0),
                                                     item.Try("Descricao"),
                                                     item.Try("HoraInicio", ""),
                                                         item.Try("HoraTermo", "")))

                End If
            Next

        End Using

        ' Agenda is overwritten on every entry and depends only on ActividadeHorario at this
        ' point. That is before the timetable step below, so activities filled in there do not
        ' change it.
        lista.ForEach(Sub(x) x.Agenda = (x.ActividadeHorario <> ""))

        If comHorario Then
            ' Timetable entries for this class and day arrive as key/value pairs, with the key
            ' being a start time. The descending order is what lets the rule described below give
            ' each row its nearest earlier key.
            For Each item In (New HorariosService).DaListaNovoHorarioParaAgenda(pkTurma, dia).OrderByDescending(Function(k) k.Key)
                Dim tempo As String = item.Key
                ' Start times are compared as strings, which orders them correctly only when both
                ' sides use the same zero-padded format ("09:00" sorts before "10:00", but "9:00"
                ' sorts after it). A row keeps the first value written to it, and keys are taken
                ' latest first, so it takes the activity of the latest key that starts at or before it.
                ' Example: with keys "08:00" and "10:00", a row at "10:30" gets the "10:00"
                ' activity.
                For Each itemDto In lista.Where(Function(x) x.HoraInicio >= tempo)
                    If itemDto.ActividadeHorario = "" Then itemDto.ActividadeHorario = item.Value
                Next
            Next
        End If
        ' The final sort is by the start-time string. OrderBy is stable, so a placeholder added
        ' before its matching agenda row stays ahead of it when both have the same start.
        Return lista.OrderBy(Function(x) x.HoraInicio).ToList
    End Function

    Public Function DaDadosAgendaDia(dia As Date, pkTurma As Integer) As List(Of DTOAgenda)
        Dim lista As New List(Of DTOAgenda)
        ' Instance used only to produce the date-comparison SQL fragment.
        Dim u As New GLOBAL_.UtilService
        Dim hashDisc As Generic.Dictionary(Of Integer, Disciplina)

        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                            DB.Select(ProfessorAgenda.Columns.HoraInicio & " HoraInicio",
                                                      ProfessorAgenda.Columns.CreatedOn,
                                                      ProfessorAgenda.Columns.HoraTermo & " HoraTermo",
                                                      ProfessorAgenda.Columns.Pk_ProfessorAgenda & " PK_ProfessorAgenda",
                                                      Disciplina.Columns.NomeExtenso & " Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Professor & " FK_Professor",
                                                      ProfessorAgenda.Columns.Fk_Disciplina & " FK_Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Turma & " FK_Turma",
                                                      ProfessorAgenda.Columns.Descricao & " Descricao").
                                                    From(ProfessorAgenda.Schema).
                                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorAgenda.Fk_DisciplinaColumn).
                                                    BuildSqlStatement & " WHERE " & ProfessorAgenda.Columns.Fk_Turma & " = @pkTurma  AND " & u.SQLDateEqual(ProfessorAgenda.Columns.Data, "@dia") & " ORDER BY " & Disciplina.Columns.NomeExtenso,
                                            SQL.Parameter("pkTurma", pkTurma),
                                            SQL.Parameter("dia", dia.Date))

            ' Discipline names come from a dictionary built from the distinct discipline keys in
            ' the result, not from the joined Disciplina column. If a key were absent, the
            ' Dictionary indexer would throw KeyNotFoundException.
            hashDisc = UtilService.HashDisciplinas(dt.Distinct("FK_Disciplina"))
            For Each Item As DataRow In dt.Rows
                Dim fkDisc As Integer = Item.Try("FK_Disciplina", 0)
                lista.Add(New DTOAgenda(Item.Try("PK_ProfessorAgenda", 0), Item.Try("FK_Turma", 0), Item.Try("FK_Professor", 0), fkDisc, Item.Try("Descricao", ""), dia, Item.Try("HoraInicio", "00:00"), Item.Try("HoraTermo", "00:00"), hashDisc(fkDisc).NomeExtenso, Item.Try(ProfessorAgenda.Columns.CreatedOn, Now)))
            Next
        End Using
        Return lista
    End Function
    ''' <summary>
    ''' Returns a teacher's agenda entries between two dates. The bounds are passed as dates only,
    ''' so their time of day is dropped. Each DTO takes its date from the row, falling back to
    ''' 1900-01-01, and the discipline name is read straight from the joined Disciplina alias, with
    ''' no dictionary lookup.
    ''' </summary>
    Public Function DaDadosAgendaDiaProfessor(inicio As Date, termo As Date, pkProf As Integer) As List(Of DTOAgenda)
        Dim lista As New List(Of DTOAgenda)
        Dim u As New GLOBAL_.UtilService

        ' The WHERE is appended after BuildSqlStatement, and its values go in through the named
        ' parameters @pkProf, @inicio and @termo rather than by concatenation.
        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                            DB.Select(ProfessorAgenda.Columns.Data,
                                                      ProfessorAgenda.Columns.HoraInicio & " HoraInicio",
                                                      ProfessorAgenda.Columns.CreatedOn,
                                                      ProfessorAgenda.Columns.HoraTermo & " HoraTermo",
                                                      ProfessorAgenda.Columns.Pk_ProfessorAgenda & " PK_ProfessorAgenda",
                                                      Disciplina.Columns.NomeExtenso & " Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Professor & " FK_Professor",
                                                      ProfessorAgenda.Columns.Fk_Disciplina & " FK_Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Turma & " FK_Turma",
                                                      ProfessorAgenda.Columns.Descricao & " Descricao").
                                                    From(ProfessorAgenda.Schema).
                                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorAgenda.Fk_DisciplinaColumn).
                                                    BuildSqlStatement & " WHERE " & ProfessorAgenda.Columns.Fk_Professor & " = @pkProf  AND " & u.SQLIsBetweenParam(ProfessorAgenda.Columns.Data, "@inicio", "@termo") & " ORDER BY " & Disciplina.Columns.NomeExtenso,
                                            SQL.Parameter("pkProf", pkProf),
                                            SQL.Parameter("inicio", inicio.Date),
                                            SQL.Parameter("termo", termo.Date))

            For Each Item As DataRow In dt.Rows
                Dim fkDisc As Integer = Item.Try("FK_Disciplina", 0)
                lista.Add(New DTOAgenda(Item.Try("PK_ProfessorAgenda", 0), Item.Try("FK_Turma", 0), Item.Try("FK_Professor", 0), fkDisc, Item.Try("Descricao", ""), Item.Try(ProfessorAgenda.Columns.Data, New Date(1900, 1, 1)), Item.Try("HoraInicio", "00:00"), Item.Try("HoraTermo", "00:00"), Item.Try("Disciplina"), Item.Try(ProfessorAgenda.Columns.CreatedOn, Now)))
            Next
        End Using
        Return lista
    End Function
    ''' <summary>
    ''' Same shape as the class day query, but filtered by teacher. Every entry again carries the
    ''' passed dia, and its discipline name comes from the dictionary.
    ''' </summary>
    Public Function DaDadosAgendaDiaProfessor(dia As Date, pkProf As Integer) As List(Of DTOAgenda)
        Dim lista As New List(Of DTOAgenda)
        Dim u As New GLOBAL_.UtilService
        Dim hashDisc As Generic.Dictionary(Of Integer, Disciplina)

        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                            DB.Select(ProfessorAgenda.Columns.HoraInicio & " HoraInicio",
                                                      ProfessorAgenda.Columns.CreatedOn,
                                                      ProfessorAgenda.Columns.HoraTermo & " HoraTermo",
                                                      ProfessorAgenda.Columns.Pk_ProfessorAgenda & " PK_ProfessorAgenda",
                                                      Disciplina.Columns.NomeExtenso & " Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Professor & " FK_Professor",
                                                      ProfessorAgenda.Columns.Fk_Disciplina & " FK_Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Turma & " FK_Turma",
                                                      ProfessorAgenda.Columns.Descricao & " Descricao").
                                                    From(ProfessorAgenda.Schema).
                                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorAgenda.Fk_DisciplinaColumn).
                                                    BuildSqlStatement & " WHERE " & ProfessorAgenda.Columns.Fk_Professor & " = @pkProf  AND " & u.SQLDateEqual(ProfessorAgenda.Columns.Data, "@dia") & " ORDER BY " & Disciplina.Columns.NomeExtenso,
                                            SQL.Parameter("pkProf", pkProf),
                                            SQL.Parameter("dia", dia.Date))

            ' The dictionary is keyed by the discipline keys present in this result, so its size
            ' equals the number of distinct disciplines on that day.
            hashDisc = UtilService.HashDisciplinas(dt.Distinct("FK_Disciplina"))
            For Each Item As DataRow In dt.Rows
                Dim fkDisc As Integer = Item.Try("FK_Disciplina", 0)
                lista.Add(New DTOAgenda(Item.Try("PK_ProfessorAgenda", 0), Item.Try("FK_Turma", 0), Item.Try("FK_Professor", 0), fkDisc, Item.Try("Descricao", ""), dia, Item.Try("HoraInicio", "00:00"), Item.Try("HoraTermo", "00:00"), hashDisc(fkDisc).NomeExtenso, Item.Try(ProfessorAgenda.Columns.CreatedOn, Now)))
            Next
        End Using
        Return lista
    End Function

    ''' <summary>
    ''' Returns a class's agenda entries across a date range, ordered by discipline name. Each DTO
    ''' keeps its own row date, unlike the single-day methods.
    ''' </summary>
    Public Function DaDadosAgenda(diaInicial As Date, diaTermo As Date, pkTurma As Integer) As List(Of DTOAgenda)
        Dim lista As New List(Of DTOAgenda)
        Dim u As New GLOBAL_.UtilService
        Dim hashDisc As Generic.Dictionary(Of Integer, Disciplina)

        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                            DB.Select(ProfessorAgenda.Columns.HoraInicio & " HoraInicio",
                                                      ProfessorAgenda.Columns.Data & " Data",
                                                      ProfessorAgenda.Columns.CreatedOn,
                                                      ProfessorAgenda.Columns.HoraTermo & " HoraTermo",
                                                      ProfessorAgenda.Columns.Pk_ProfessorAgenda & " PK_ProfessorAgenda",
                                                      Disciplina.Columns.NomeExtenso & " Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Professor & " FK_Professor",
                                                      ProfessorAgenda.Columns.Fk_Disciplina & " FK_Disciplina",
                                                      ProfessorAgenda.Columns.Fk_Turma & " FK_Turma",
                                                      ProfessorAgenda.Columns.Descricao & " Descricao").
                                                    From(ProfessorAgenda.Schema).
                                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorAgenda.Fk_DisciplinaColumn).
                                                    BuildSqlStatement & " WHERE " & ProfessorAgenda.Columns.Fk_Turma & " = @pkTurma  AND " & u.SQLIsBetweenParam(ProfessorAgenda.Columns.Data, "diaInicial", "diaTermo") & " ORDER BY " & Disciplina.Columns.NomeExtenso,
                                            SQL.Parameter("pkTurma", pkTurma),
                                            SQL.Parameter("diaInicial", diaInicial.Date),
                                            SQL.Parameter("diaTermo", diaTermo.Date))

            ' The lookup dictionary is built once per query rather than once per row.
            hashDisc = UtilService.HashDisciplinas(dt.Distinct("FK_Disciplina"))

            For Each Item As DataRow In dt.Rows
                Dim fkDisc As Integer = Item.Try("FK_Disciplina", 0)
                ' The row date falls back to the current time when the column cannot be read.
                Dim dataitem As Date = Item.Try(ProfessorAgenda.Columns.Data, Now)
                lista.Add(New DTOAgenda(Item.Try("PK_ProfessorAgenda", 0), Item.Try("FK_Turma", 0), Item.Try("FK_Professor", 0), fkDisc, Item.Try("Descricao", ""), dataitem, Item.Try("HoraInicio", "00:00"), Item.Try("HoraTermo", "00:00"), hashDisc(fkDisc).NomeExtenso, Item.Try(ProfessorAgenda.Columns.CreatedOn, Now)))
            Next
        End Using
        Return lista
    End Function
    ''' <summary>
    ''' Loads the ProfessorAgenda record identified by the DTO's key and copies class, teacher,
    ''' discipline, description, date and both times onto it. Fields not copied here, such as
    ''' BloqueiaDia, are not set from the DTO.
    ''' </summary>
    Public Sub GravaMarcacoesAgendaProfessor(registo As DTOAgenda, user As String, ip As String)
        Dim daAgenda As New ProfessorAgenda(registo.Pk_ProfessorAgenda)
        daAgenda.Fk_Turma = registo.Fk_Turma
        daAgenda.Fk_Professor = registo.Fk_Professor
        daAgenda.Fk_Disciplina = registo.Fk_Disciplina
        daAgenda.Descricao = registo.Descricao
        daAgenda.Data = registo.Data
        daAgenda.HoraInicio = registo.HoraInicio
        daAgenda.HoraTermo = registo.HoraTermo
        ' Save receives the user, the IP and the Agendas log entity, packaged by BuildBySubSonic.
        daAgenda.Save(UtilService.BuildBySubSonic(user, ip, EnumEntidadesLog.Agendas))
    End Sub
End Class
End Namespace
