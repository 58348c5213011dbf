' Reads, saves, deletes and copies one person's daily schedule entries (day, start and end time
' strings, notes) in the Pessoal database. Most delete routes first write an audit row through
' SaveRegistoLOGHorario and then remove rows by primary key, by day, by date range or by weekday.
' Copying takes a Monday–Saturday week of entries as a template and clears the target range,
' either fully or in alternate weeks. GravarCopiaDeHorariosDeAte then places each template entry
' on every matching weekday in the range, skips holidays and batch-saves the result.
' CopiarHorarioFuncionarios runs that copy in parallel for many people and reports which ids
' succeeded or threw.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace Pessoal

    Public Class HorarioPessoalService

        ''' <summary>
        ''' Returns the entries of one person whose day falls within the two bounds, mapped to the
        ''' shared teacher-schedule DTO. The bounds are passed with .Date, so any time of day on the
        ''' arguments has no effect on the filter.
        ''' </summary>
        Function GetHorario(ByVal FKPessoal As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime) As List(Of DALDTOs.DTOHorarioDocenteConjunto)
            Dim retList As New List(Of DALDTOs.DTOHorarioDocenteConjunto)

            Dim U As New GLOBAL_.UtilService
            Dim SQLHorario As String = "SELECT * FROM " & Tables.H_HorarioPessoal & " " +
                                       "WHERE (" & H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & U.SQLIsBetweenParam(H_HorarioPessoal.DiaColumn.QualifiedName, "DataInicio", "DataFim") & ") "
            ' The SQL text refers to @FKPessoal, @DataInicio and @DataFim, so the parameter names
            ' passed here must match exactly those placeholders.
            Dim dtHorario As DataTable = MilaLia.Core.SQL.Q(
                SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLHorario,
                MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal),
                MilaLia.Core.SQL.Parameter("DataInicio", DataInicio.Date),
                MilaLia.Core.SQL.Parameter("DataFim", DataFim.Date)
            )
            For Each dRow As DataRow In dtHorario.Rows
                ' Each column is read through Try with a fallback of the expected type, so a
                ' missing or unreadable value becomes an empty string, 0 or 1900-01-01 instead of
                ' an exception.
                Dim Observacao As String = dRow.Try("Observacoes", "")
                Dim _PK As Integer = dRow.Try("PK_HorarioPessoal", 0)
                Dim _Dia As Date = dRow.Try("Dia", New Date(1900, 1, 1)).Date
                Dim _HoraInicio As String = dRow.Try("HoraInicio", "")
                Dim _HoraFim As String = dRow.Try("HoraTermo", "")

                ' Positions with no counterpart in a personal schedule are filled with constants
                ' (-1, empty strings, zeros), and the notes value is passed in two positions.
                retList.Add(New DALDTOs.DTOHorarioDocenteConjunto(_PK, _Dia, _HoraInicio, _HoraFim, -1, "", FKPessoal, 0, 0, 0,
                                                                  0,
                                                                  0, Observacao, "", 0, 0, Observacao, "", "", 0, "", 0
                ))

            Next

            Return retList
        End Function

        ''' <summary>
        ''' Loads the entry with PKHorario if it exists and overwrites all its fields; when no such
        ''' row exists the object stays new and Save inserts it. Only the date part of Dia is
        ''' stored, and the user name goes to Save for auditing.
        ''' </summary>
        Sub SaveHorario(ByVal PKHorario As Integer, ByVal FKPessoal As Integer, ByVal Dia As DateTime, ByVal HoraInicio As String, ByVal HoraTermo As String, ByVal Observacoes As String, ByVal UtilizadorLOG As String)
            Dim Horario As New H_HorarioPessoal(PKHorario)
            Horario.Fk_Pessoal = FKPessoal
            Horario.Dia = Dia.Date
            Horario.HoraInicio = HoraInicio
            Horario.HoraTermo = HoraTermo
            Horario.Observacoes = Observacoes
            Horario.Save(UtilizadorLOG)
        End Sub

        Sub DeleteHorario(ByVal PKHorario As Integer, ByVal UtilizadorLog As String)

            ' A zero key means there is nothing to delete, so no log row is written either.
            If PKHorario = 0 Then Exit Sub

            Dim TempDadosHorario As New DALPESSOAL.H_HorarioPessoal(PKHorario) 'fazer load para obter os dados e assim colocar no comentario
            ' The key did not match a stored row, so the method returns without logging or
            ' deleting.
            If (TempDadosHorario.IsNew) Then
                Exit Sub
            End If

            ' The row is loaded and logged before the delete so the audit text can still show its
            ' day and times; the log year is the entry's own year.
            Dim comentario = "Apagou Horário PK:" & PKHorario & "; Dia:" & TempDadosHorario.Dia.To_ddmmyyyy_ZeroPadded & "; Inicio:" & TempDadosHorario.HoraInicio & "; Fim:" & TempDadosHorario.HoraTermo
            SaveRegistoLOGHorario(TempDadosHorario.Dia.Year, TempDadosHorario.Fk_Pessoal, "APAGOU HORARIO INDIVIDUAL", comentario, UtilizadorLog)

            H_HorarioPessoal.Delete(PKHorario)

        End Sub

        ''' <summary>
        ''' Deletes every entry of one person on a single day. Copy routines call it with GravaLog
        ''' False because they write their own single copy log entry instead.
        ''' </summary>
        Sub DeleteHorario(ByVal FKPessoal As Integer, ByVal Dia As DateTime, ByVal UtilizadorLog As String, ByVal GravaLog As Boolean)

            If FKPessoal = 0 Then Exit Sub

            If (GravaLog) Then
                Dim comentario = "Apagou Horário Dia:" & Dia.To_ddmmyyyy_ZeroPadded & ""
                SaveRegistoLOGHorario(Dia.Year, FKPessoal, "APAGOU HORARIO DIA", comentario, UtilizadorLog)
            End If

            Dim U As New GLOBAL_.UtilService
            ' The day comparison text comes from SQLDateEqual and refers to @Dia, which is bound
            ' below to the date part of Dia.
            Dim SQLDelete As String = "DELETE FROM " & Tables.H_HorarioPessoal & " " +
                  "WHERE (" & H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & " = " & FKPessoal & ") AND " +
                                      "(" & U.SQLDateEqual(H_HorarioPessoal.DiaColumn.QualifiedName, "@Dia") & ") "

            MilaLia.Core.SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLDelete,
                MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal),
                MilaLia.Core.SQL.Parameter("Dia", Dia.Date)
            )

        End Sub

        ''' <summary>
        ''' Deletes all entries of one person between two dates. The optional log row is filed under
        ''' the start date's year, even when the range crosses into the next year.
        ''' </summary>
        Sub DeleteHorario(ByVal FKPessoal As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal UtilizadorLog As String, ByVal GravaLog As Boolean)

            If FKPessoal = 0 Then Exit Sub

            If (GravaLog) Then
                Dim comentario = "Apagou Horário DiaInicio:" & DataInicio.To_ddmmyyyy_ZeroPadded & "; DiaFim:" & DataFim.To_ddmmyyyy_ZeroPadded & ""
                SaveRegistoLOGHorario(DataInicio.Year, FKPessoal, "APAGOU HORARIO INTERVALO DATAS", comentario, UtilizadorLog)
            End If

            Dim U As New GLOBAL_.UtilService
            Dim SQLDelete As String = "DELETE FROM " & Tables.H_HorarioPessoal & " " +
                  "WHERE (" & H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND " +
                                      "(" & U.SQLIsBetweenParam(H_HorarioPessoal.DiaColumn.QualifiedName, "DataInicio", "DataFim") & ") "

            MilaLia.Core.SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLDelete,
                MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal),
                MilaLia.Core.SQL.Parameter("DataInicio", DataInicio.Date),
                MilaLia.Core.SQL.Parameter("DataFim", DataFim.Date)
            )

        End Sub

        ''' <summary>
        ''' Walks each day from dataInicio to dataTermo inclusive and deletes whole days only in
        ''' alternate weeks, one DELETE per day and without any log row. The flag starts as
        ''' apagarPrimeiraSemana and flips on every Sunday before the check, so weeks run Sunday to
        ''' Saturday.
        ''' </summary>
        Sub DeleteHorario_SemanasAlternadas(ByVal PKPessoal As Integer, dataInicio As DateTime, dataTermo As DateTime, apagarPrimeiraSemana As Boolean, UtilizadorLOG As String)
            Dim alternar As Boolean = apagarPrimeiraSemana

            Dim diasEntreds = DateDiff(DateInterval.Day, dataInicio, dataTermo)
            For i = 0 To diasEntreds
                Dim dia = dataInicio.AddDays(i)

                ' Example with apagarPrimeiraSemana False and a Wednesday start:
                ' Wednesday–Saturday are kept, the first Sunday flips the flag so that whole week
                ' is deleted, and the next Sunday flips it back. This matches the week parity used
                ' by GravarCopiaDeHorariosDeAte.
                If dia.DayOfWeek = DayOfWeek.Sunday Then
                    'se chega ao domingo, altera
                    alternar = Not alternar
                End If

                If Not alternar Then
                    Continue For
                End If

                DeleteHorario(PKPessoal, dia, UtilizadorLOG, False)
            Next

        End Sub

        ''' <summary>
        ''' Deletes one person's entries only on the dates in the range that fall on DiaSemana. For
        ''' example, a range from Monday the 1st to Sunday the 14th with Wednesday selects the 3rd
        ''' and the 10th. When no date matches, nothing is logged or deleted.
        ''' </summary>
        Sub DeleteHorario(ByVal FKPessoal As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal DiaSemana As DayOfWeek, ByVal UtilizadorLog As String)

            If FKPessoal = 0 Then Exit Sub

            Dim ListaDatasValidas As New List(Of Date)
            Dim diasEntreds = DateDiff(DateInterval.Day, DataInicio, DataFim)
            For i = 0 To diasEntreds
                Dim dia = DataInicio.AddDays(i)
                If dia.DayOfWeek = DiaSemana Then
                    ListaDatasValidas.Add(dia)
                End If
            Next

            If ListaDatasValidas.Count > 0 Then
                If FKPessoal = 0 Then Exit Sub
                Dim comentario = "Apagou Horário DiaInicio:" & DataInicio.To_ddmmyyyy_ZeroPadded & "; DiaFim:" & DataFim.To_ddmmyyyy_ZeroPadded & ""
                SaveRegistoLOGHorario(DataInicio.Year, FKPessoal, "APAGOU HORARIO INTERVALO DATAS - DIA SEMANA", comentario, UtilizadorLog)

                Dim U As New GLOBAL_.UtilService
                ' The matching dates are written into the statement as an IN list built by
                ' BuildIN, so only the person key needs a parameter.
                Dim SQLDelete As String = "DELETE FROM " & Tables.H_HorarioPessoal & " " +
                    "WHERE (" & H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & " = " & FKPessoal & ") AND " +
                              "(" & H_HorarioPessoal.DiaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(ListaDatasValidas) & ") "

                MilaLia.Core.SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLDelete,
                    MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal)
                )
            End If
        End Sub

        ''' <summary>
        ''' Same weekday selection as the previous overload, but a row is removed only when its
        ''' start and end time strings are both exactly equal to HoraInicio and HoraTermo. Entries
        ''' on those dates with other times stay.
        ''' </summary>
        Sub DeleteHorario(ByVal FKPessoal As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal DiaSemana As DayOfWeek, ByVal HoraInicio As String, ByVal HoraTermo As String, ByVal UtilizadorLog As String)

            If FKPessoal = 0 Then Exit Sub

            Dim ListaDatasValidas As New List(Of Date)
            Dim diasEntreds = DateDiff(DateInterval.Day, DataInicio, DataFim)
            For i = 0 To diasEntreds
                Dim dia = DataInicio.AddDays(i)
                If dia.DayOfWeek = DiaSemana Then
                    ListaDatasValidas.Add(dia)
                End If
            Next

            If ListaDatasValidas.Count > 0 Then
                If FKPessoal = 0 Then Exit Sub
                Dim comentario = "Apagou Horário DiaInicio:" & DataInicio.To_ddmmyyyy_ZeroPadded & "; DiaFim:" & DataFim.To_ddmmyyyy_ZeroPadded & "; Inicio:" & HoraInicio & "; Fim:" & HoraTermo & ""
                SaveRegistoLOGHorario(DataInicio.Year, FKPessoal, "APAGOU HORARIO INTERVALO DATAS - DIA SEMANA E HORA", comentario, UtilizadorLog)

                Dim U As New GLOBAL_.UtilService
                Dim SQLDelete As String = "DELETE FROM " & Tables.H_HorarioPessoal & " " +
                    "WHERE (" & H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & " = " & FKPessoal & ") AND " +
                              "(" & H_HorarioPessoal.DiaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(ListaDatasValidas) & ") AND " +
                              "(" & H_HorarioPessoal.HoraInicioColumn.QualifiedName & " = @HoraInicio) AND " +
                              "(" & H_HorarioPessoal.HoraTermoColumn.QualifiedName & " = @HoraTermo) "

                MilaLia.Core.SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLDelete,
                    MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal),
                    MilaLia.Core.SQL.Parameter("HoraInicio", HoraInicio),
                    MilaLia.Core.SQL.Parameter("HoraTermo", HoraTermo)
                )
            End If
        End Sub


        ''' <summary>
        ''' Copies one person's own schedule from the week containing umDiaDaSemanaMatriz onto the
        ''' range inicio–termo. First throws if GetWeekDates yields no Monday or Saturday.
        ''' </summary>
        Sub CopiarHorarioPessoal(umDiaDaSemanaMatriz As Date, inicio As Date, termo As Date, pkPessoal As Integer, semanasAlternadas As Boolean, UtilizadorLOG As String)

            Dim listOfWeekdates = umDiaDaSemanaMatriz.GetWeekDates()

            '1 obter a semana onde está a data especificada
            '2 obter uma colec da coluna presentnte a data
            '3 criar as celulas para copiar 
            Dim inicioSemanaMatriz As Date = listOfWeekdates.First(Function(x) x.DayOfWeek = DayOfWeek.Monday)
            Dim fimSemanaMatriz As Date = listOfWeekdates.First(Function(x) x.DayOfWeek = DayOfWeek.Saturday)

            ' The template week is read before the target range is cleared. If that range includes
            ' the template week itself, deleting first would leave nothing to copy.
            Dim baseSchedule As H_HorarioPessoalCollection = DALPESSOAL.DB.Select().From(DALPESSOAL.H_HorarioPessoal.Schema).Where(DALPESSOAL.H_HorarioPessoal.Columns.Fk_Pessoal).IsEqualTo(pkPessoal).And(DALPESSOAL.H_HorarioPessoal.Columns.Dia).IsBetweenAnd(inicioSemanaMatriz.Date, fimSemanaMatriz.Date).ExecuteAsCollection(Of H_HorarioPessoalCollection)()

            ' The clearing uses the same alternate-week parity as the copy, so only the weeks that
            ' will be rewritten lose their entries. The deletes write no log row.
            If semanasAlternadas Then
                'apaga intervalo de datas em semanas alternadas
                DeleteHorario_SemanasAlternadas(pkPessoal, inicio, termo, False, UtilizadorLOG)
            Else
                'apaga todo o intervalo de datas
                DeleteHorario(pkPessoal, inicio, termo, UtilizadorLOG, False)
            End If

            GravarCopiaDeHorariosDeAte(baseSchedule, inicio, termo, semanasAlternadas, pkPessoal, UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Same flow as the overload above, but the template collection comes from the caller, so
        ''' the week of umDiaDaSemanaMatriz does not choose which rows are copied here.
        ''' </summary>
        Sub CopiarHorarioPessoal(weekBase As H_HorarioPessoalCollection, umDiaDaSemanaMatriz As Date, inicio As Date, termo As Date, pkPessoal As Integer, semanasAlternadas As Boolean, UtilizadorLOG As String)
            Dim listOfWeekdates = umDiaDaSemanaMatriz.GetWeekDates()

            '1 obter a semana onde está a data especificada
            '2 obter uma colec da coluna presentnte a data
            '3 criar as celulas para copiar 
            Dim inicioSemanaMatriz As Date = listOfWeekdates.First(Function(x) x.DayOfWeek = DayOfWeek.Monday)
            Dim fimSemanaMatriz As Date = listOfWeekdates.First(Function(x) x.DayOfWeek = DayOfWeek.Saturday)

            If semanasAlternadas Then
                'apaga intervalo de datas em semanas alternadas
                DeleteHorario_SemanasAlternadas(pkPessoal, inicio, termo, False, UtilizadorLOG)
            Else
                'apaga todo o intervalo de datas
                DeleteHorario(pkPessoal, inicio, termo, UtilizadorLOG, False)
            End If

            GravarCopiaDeHorariosDeAte(weekBase, inicio, termo, semanasAlternadas, pkPessoal, UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Writes copies of the template entries onto every day from dataInicioCopia to
        ''' dataTermoCopia whose weekday matches. An empty template returns before logging or
        ''' inserting, so the range cleared by the caller stays empty.
        ''' </summary>
        Private Sub GravarCopiaDeHorariosDeAte(weekSource As H_HorarioPessoalCollection, dataInicioCopia As Date, dataTermoCopia As Date, semanasAlternadas As Boolean, pkPessoal As Integer, UtilizadorLog As String)

            'obter celulas em semana onde cai a data de copia dataInicioCopia
            'calcular o numero de dias até adata termo

            'por cada dia, se nao for semana alternada ou se for, sendo ou semanas alternas impares efectuar o ciclo e fazer o copy 
            If weekSource.Count = 0 Then Exit Sub

            Dim semanaimpar = False
            ' Holidays are loaded for every year from dataInicioCopia to dataTermoCopia. Holiday days in the period
            ' were already deleted by the caller, so they end up with no entries.
            Dim listaFeriados As New List(Of DALDTOsPESSOAL.DTOFeriado)
            ' Holidays are collected for every calendar year the range touches, so a range from
            ' December into January checks both years.
            For ano = dataInicioCopia.Year To dataTermoCopia.Year
                listaFeriados.AddRange(New TabelasGeraisService().GetListaFeriados(ano))
            Next

            Dim comentario = "Copiou Horário DiaInicio:" & dataInicioCopia.To_ddmmyyyy_ZeroPadded & "; DiaFim:" & dataTermoCopia.To_ddmmyyyy_ZeroPadded & "; SemanasAlternadas:" & semanasAlternadas & ""
            ' The copy log row is filed under the end date's year, while the delete overloads use
            ' the start year.
            SaveRegistoLOGHorario(dataTermoCopia.Year, pkPessoal, "COPIA DE HORARIO DE ATE", comentario, UtilizadorLog)


            Dim colecaoParaInserir As New H_HorarioPessoalCollection
            ' Example with semanasAlternadas from Wednesday the 1st to Tuesday the 14th: days 1–4
            ' are skipped, Sunday the 5th flips the flag so days 5–11 are copied, and Sunday the
            ' 12th flips it back so days 12–14 are skipped. Without alternate weeks every day is
            ' processed.
            Dim diasEntreds = DateDiff(DateInterval.Day, dataInicioCopia, dataTermoCopia)
            For i = 0 To diasEntreds
                Dim dia = dataInicioCopia.AddDays(i).Date

                If dia.DayOfWeek = DayOfWeek.Sunday Then
                    'se chega ao domingo, altera
                    semanaimpar = Not semanaimpar
                End If

                If Not semanaimpar Then
                    If semanasAlternadas Then
                        Continue For
                    End If
                End If

                'Se aqui estiver significa que aplico o dia no calendario
                'daqui a copiar celulas com o dia 
                For Each celulaSemanaBase In weekSource.Where(Function(x) x.Dia.DayOfWeek = dia.DayOfWeek)

                    If listaFeriados.Count > 0 Then
                        ' The holiday test runs per entry, so every entry on a holiday date is
                        ' left out and that day stays empty.
                        If listaFeriados.Exists(Function(x) x._DataFeriadoDate.Date = dia.Date) Then
                            Continue For
                        End If
                    End If

                    'os DOW dos dias da semana teem de coincidir
                    Dim celF = GetCopiaCelulaHorario(celulaSemanaBase, pkPessoal)

                    celF.Dia = dia
                    colecaoParaInserir.Add(celF)
                Next


            Next

            ' All copies are saved in one batch after the loop, so nothing is inserted until every
            ' target day has been processed.
            colecaoParaInserir.BatchSave(UtilizadorLog)
        End Sub

        ''' <param name="umDiaDaSemanaMatriz">Dia de referência da semana onde está o horario matriz, ja que este nao esta necessariamente na mesma semana do periodo</param>
        Function CopiarHorarioFuncionarios(idsPessoal As List(Of Integer), umDiaDaSemanaMatriz As Date, inicio As Date, termo As Date, semanasAlternadas As Boolean, UtilizadorLOG As String) As CopiarHorarioResult
            ' Each id is copied from that person's own entries in the reference week. Ids run in
            ' parallel, and the thread-safe bags collect outcomes. An exception for one id marks
            ' only that id as failed, and the result lists are not in input order.
            Dim bagDone As New System.Collections.Concurrent.ConcurrentBag(Of Integer)
            Dim bagError As New System.Collections.Concurrent.ConcurrentBag(Of Integer)

            Dim po As New System.Threading.Tasks.ParallelOptions()
            po.MaxDegreeOfParallelism = -1 '-1 é sem limite de paralelismo
            System.Threading.Tasks.Parallel.ForEach(idsPessoal, po,
                Sub(item)
                    Dim pkPessoal = CInt(item)
                    Try
                        CopiarHorarioPessoal(umDiaDaSemanaMatriz, inicio, termo, pkPessoal, semanasAlternadas, UtilizadorLOG)
                        bagDone.Add(item)
                    Catch ex As Exception
                        bagError.Add(item)
                    End Try
                End Sub)

            Dim RS As New CopiarHorarioResult
            RS.Sucess = bagDone.ToList()
            RS.Failed = bagError.ToList()
            Return RS
        End Function

        ''' <summary>
        ''' Loads the template once from FKPessoalBase's reference week and gives every target
        ''' person a copy of it. The collection is shared by all parallel tasks and only read by
        ''' them.
        ''' </summary>
        Function CopiarHorarioFuncionarios(FKPessoalBase As Integer, idsPessoal As List(Of Integer), umDiaDaSemanaMatriz As Date, inicio As Date, termo As Date, semanasAlternadas As Boolean, UtilizadorLOG As String) As CopiarHorarioResult
            Dim bagDone As New System.Collections.Concurrent.ConcurrentBag(Of Integer)
            Dim bagError As New System.Collections.Concurrent.ConcurrentBag(Of Integer)

            'obter dia de inicio e fim do da semana de referencia em que está o umDiaDaSemanaMatriz
            Dim listOfWeekdates = umDiaDaSemanaMatriz.GetWeekDates()
            Dim inicioSemanaMatriz As Date = listOfWeekdates.First(Function(x) x.DayOfWeek = DayOfWeek.Monday)
            Dim fimSemanaMatriz As Date = listOfWeekdates.First(Function(x) x.DayOfWeek = DayOfWeek.Saturday)

            'Obter colecção de horario de refencia 
            Dim baseSchedule As H_HorarioPessoalCollection = DALPESSOAL.DB.Select().From(H_HorarioPessoal.Schema).Where(H_HorarioPessoal.Columns.Fk_Pessoal).IsEqualTo(FKPessoalBase).And(H_HorarioPessoal.Columns.Dia).IsBetweenAnd(inicioSemanaMatriz.Date, fimSemanaMatriz.Date).ExecuteAsCollection(Of H_HorarioPessoalCollection)()

            Dim po As New System.Threading.Tasks.ParallelOptions()
            po.MaxDegreeOfParallelism = -1 '-1 é sem limite de paralelismo
            System.Threading.Tasks.Parallel.ForEach(idsPessoal, po,
                Sub(item)
                    Dim pkPessoal = CInt(item)
                    Try
                        CopiarHorarioPessoal(baseSchedule, umDiaDaSemanaMatriz, inicio, termo, pkPessoal, semanasAlternadas, UtilizadorLOG)
                        bagDone.Add(item)
                    Catch ex As Exception
                        bagError.Add(item)
                    End Try
                End Sub)
            Dim RS As New CopiarHorarioResult
            RS.Sucess = bagDone.ToList()
            RS.Failed = bagError.ToList()
            Return RS
        End Function

        ''' <summary>
        ''' Builds a new, unsaved entry with the source's fields. A FKPessoal of 0 keeps the source
        ''' owner; any other value reassigns the copy to that person.
        ''' </summary>
        Private Function GetCopiaCelulaHorario(ByVal schedule As H_HorarioPessoal, ByVal FKPessoal As Integer) As H_HorarioPessoal
            Dim celFonte As New H_HorarioPessoal
            celFonte.Pk_HorarioPessoal = schedule.Pk_HorarioPessoal
            celFonte.Fk_Pessoal = If(FKPessoal = 0, schedule.Fk_Pessoal, FKPessoal)
            celFonte.Dia = schedule.Dia
            celFonte.HoraInicio = schedule.HoraInicio
            celFonte.HoraTermo = schedule.HoraTermo
            celFonte.Observacoes = schedule.Observacoes

            Return celFonte
        End Function


        ''' <summary>
        ''' Creates a new audit record, since key 0 loads nothing, under the given year, person and
        ''' record type. The description is cut to its first 7000 characters.
        ''' </summary>
        Private Sub SaveRegistoLOGHorario(ByVal AnoEconomico As Integer, ByVal FKPessoal As Integer, ByVal TipoRegisto As String, ByVal DescricaoRegisto As String, ByVal Utilizador As String)
            Dim LOG As New DALPESSOAL.D_LogHorario(0)
            LOG.AnoEconomico = AnoEconomico
            LOG.Fk_Pessoal = FKPessoal
            LOG.TipoLOG = TipoRegisto
            LOG.RegistoLOG = Left(DescricaoRegisto, 7000)
            LOG.Save(Utilizador)
        End Sub

    End Class


End Namespace
