' Computes absence (falta) summaries and per-type limit checks for staff, builds vacation maps as
' DataTables for teaching and non-teaching staff, and manages absence communications, their
' justifications and their file attachments. Most methods build SQL text from the DAL's qualified
' column names, run it through SQL.Q with named parameters, and then fold the returned DataRows in
' VB. The limit checks share one aggregate shape: a row with no tempo, hours or half-day counts as
' a full day (TFaltas), while partial rows feed TMeioDia, THoras and TTempos. Attachments live in
' the DALIMAGENS JustificacaoFaltas_Pessoal table and point to a communication, a communication
' group, a justification, or a mix of these, which is why the save, read and delete methods set or
' clear each link explicitly.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports SubSonic

Namespace Pessoal
''' <summary>
''' Holds no instance state: every method creates the helper services it needs (UtilService,
''' FaltasService, PessoalService and others) locally, so instances can be created freely and calls
''' do not depend on each other's order.
''' </summary>
Public Class FaltasServiceNew

#Region "Resumo de faltas dadas por um funcionário num determinado intervalo"
    ''' <summary>
    ''' Returns two lists for one employee and date range. Item1 has one entry per absence type with
    ''' totals over the range. Item2 has one entry per absence type and date, newest date first
    ''' within each type, with the formatted date in the description slot.
    ''' </summary>
    Public Function GetResumoFaltas(ByVal FKPessoal As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As Tuple(Of List(Of DTOPessoalTempoServFaltas), List(Of DTOPessoalTempoServFaltas))
        Dim LDTOAgrupado As New List(Of DTOPessoalTempoServFaltas)
        Dim LDTOIndividual As New List(Of DTOPessoalTempoServFaltas)

        Dim util As New GLOBAL_.UtilService
        Dim fService As New FaltasService

        ' The F127 id is looked up by its letter, not hard-coded, so the halving rule in both
        ' loops follows whatever id that letter has in the Falta table.
        Dim IDFaltaF127 = fService.DaIDFaltaPelaLetra("F127")

        ' TFaltas adds 1 for each row whose tempo, hours and half-day are all zero or null, so it
        ' counts full days only. A row with 2 hours adds 0 to TFaltas and 2 to THoras; a half-day
        ' row adds 0 to TFaltas and 1 to TMeioDia.
        Dim shtmpSQLAgrupado As String = "SELECT " & Falta.DescrColumn.QualifiedName & ", SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName &
            ", 0) <> 0 OR "
        shtmpSQLAgrupado &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQLAgrupado &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQLAgrupado &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        shtmpSQLAgrupado &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQLAgrupado &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        ' SQLIsBetweenParam emits a range test against the named parameters DataInicio and
        ' DataFim. Those names must match the SQL.Parameter names given to SQL.Q below, or the
        ' query fails for an undeclared variable.
        shtmpSQLAgrupado &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" &
            util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") "
        ' ID_Falta is grouped and selected alongside the description, so the loop can compare each
        ' row with the F127 id and the DTO can carry the type id.
        shtmpSQLAgrupado &= "GROUP BY " & Falta.DescrColumn.QualifiedName & ", " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        shtmpSQLAgrupado &= "ORDER BY " & Falta.DescrColumn.QualifiedName & " "
        ' Both bounds are passed with .Date, which drops any time part, so the range runs from
        ' midnight of DataInicio to midnight of DataFim.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQLAgrupado, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))
        For Each dr As DataRow In dt.Rows
            Dim iNumFaltas As Integer = dr.Try("TFaltas", 0)
            Dim iIDFalta As Integer = dr.Try("ID_Falta", 0)
            ' For F127 the full-day count is halved. The quotient is a Double stored back into an
            ' Integer, which rounds to the nearest even number on a tie: 4 gives 2, 3 gives 1.5
            ' and becomes 2, 5 gives 2.5 and becomes 2.
            If (iIDFalta = IDFaltaF127) Then
                iNumFaltas = iNumFaltas / 2.0
            End If

            ' The two leading zeros and the argument order follow the DTOPessoalTempoServFaltas
            ' constructor. The fifth argument is the full-day count after any F127 halving, then
            ' the tempos, hours and half-day totals.
            LDTOAgrupado.Add(New DTOPessoalTempoServFaltas(0, 0, iIDFalta, dr.Try(Of String)("Descr", ""), iNumFaltas, dr.Try(Of Double)("TTempos", 0),
                                                           dr.Try("THoras", 0), dr.Try(Of Double)("TMeioDia", 0)))
        Next

        ' Same aggregates as the first query, with Data_Falta added to the SELECT and GROUP BY so
        ' each absence type is split into one row per date.
        shtmpSQLAgrupado = "SELECT " & Falta.DescrColumn.QualifiedName & ", SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName &
            ", 0) <> 0 OR "
        shtmpSQLAgrupado &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQLAgrupado &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQLAgrupado &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & ", " &
            FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
        shtmpSQLAgrupado &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQLAgrupado &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        shtmpSQLAgrupado &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" &
            util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") "
        shtmpSQLAgrupado &= "GROUP BY " & Falta.DescrColumn.QualifiedName & ", " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & ", " &
            FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
        ' Sorted by description and then by newest date, so the per-day list reads type by type
        ' with recent days first.
        shtmpSQLAgrupado &= "ORDER BY " & Falta.DescrColumn.QualifiedName & ", " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " DESC "
        dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQLAgrupado, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))
        For Each dr As DataRow In dt.Rows
            Dim iNumFaltas As Integer = dr.Try("TFaltas", 0)
            Dim iIDFalta As Integer = dr.Try("ID_Falta", 0)
            If (iIDFalta = IDFaltaF127) Then
                iNumFaltas = iNumFaltas / 2.0
            End If

            ' The date goes into the description slot in zero-padded day-month-year form. A null
            ' date falls back to 1 Jan 1900 and shows as that date.
            LDTOIndividual.Add(New DTOPessoalTempoServFaltas(0, 0, iIDFalta, dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                                                             iNumFaltas, dr.Try(Of Double)("TTempos", 0), dr.Try("THoras", 0), dr.Try(Of Double)("TMeioDia", 0)))
        Next

        ' Item1 is the per-type summary and Item2 the per-day breakdown. Both lists are empty when
        ' the employee has no absence in the range.
        Return Tuple.Create(LDTOAgrupado, LDTOIndividual)
    End Function
#End Region

#Region "CHECK LIMITES DAS FALTAS"

#Region "Check Faltas 102"
    ''' <summary>
    ''' Convenience overload. It derives the start of the counting year from Ano and ends the range
    ''' at the latest date in DiasFalta, then delegates to the date-range overload.
    ''' </summary>
    Public Function CheckFaltas102AtingiuLimite(ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal Ano As Integer,
                                                ByVal DiasFalta As IEnumerable(Of Date)) As Tuple(Of Boolean, String)
        ' Teaching staff count from 1 September of Ano and everyone else from 1 January. For Ano
        ' 2023 that gives 01-09-2023 for a Docente and 01-01-2023 otherwise.
        Dim dataInicioAnoLet As Date = If(Docente, New Date(Ano, 9, 1), New Date(Ano, 1, 1))
        ' DiasFalta must hold at least one date, because Max on an empty sequence throws
        ' InvalidOperationException. The range ends on the latest requested day, so the monthly
        ' checks below look at that day's month.
        Return CheckFaltas102AtingiuLimite(FKPessoal, Docente, dataInicioAnoLet, DiasFalta.Max().Date)
    End Function
    ''' <summary>
    ''' Checks one employee against the monthly and annual limits for absences whose CodME is 51 or
    ''' 52. Returns whether any limit is reached and a message. Monthly limits only count in the
    ''' month of DataFim; annual limits use the totals over the whole range.
    ''' </summary>
    Public Function CheckFaltas102AtingiuLimite(ByVal FKPessoal As Integer, ByVal Docente As Boolean,
                                                ByVal DataInicio As Date, ByVal DataFim As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService
        Dim atingiuLimite As Boolean = False
        Dim sTextoLimite As String = ""

        Dim shtmpSQL As String = "SELECT SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQL &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") AS Mes "
        shtmpSQL &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQL &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        ' Only Falta rows with CodME 51 or 52 are summed; other absence types never count toward
        ' these limits.
        shtmpSQL &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (51, 52)) "
        ' Rows are grouped by month number only, not by year, so a range longer than twelve months
        ' adds same-numbered months of different years together in one row.
        shtmpSQL &= "GROUP BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") "
        shtmpSQL &= "ORDER BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") DESC "

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))

        Dim iNumFaltas As Integer = 0
        Dim dDuracaoFaltas As Double = 0
        For Each dr As DataRow In dt.Rows
            Dim iMes As Integer = dr.Try("Mes", 0)
            Dim iTFaltas As Integer = dr.Try("TFaltas", 0)
            Dim iTTempos As Integer = dr.Try("TTempos", 0)
            Dim dTHoras As Double = dr.Try(Of Double)("THoras", 0)
            Dim iTMeioDia As Integer = dr.Try("TMeioDia", 0)

            ' For non-teaching staff each half-day counts as 3.5 hours. Example: 2 half-days and 5
            ' recorded hours give 5 + 7 = 12 hours for that month.
            If (Not Docente) Then
                dTHoras += (3.5 * iTMeioDia)
            End If

            ' A Docente reaches the monthly limit with one full day, and anyone else with two, but
            ' only when the row is the month of DataFim; earlier months still feed the annual
            ' totals below.
            If (Docente) Then
                If (iTFaltas >= 1) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    ' The monthly day message replaces the text, while the tempos and hours
                    ' messages below append to it, so in the same month both can appear in that
                    ' order.
                    sTextoLimite = "Atingiu limite mensal em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            Else
                If (iTFaltas >= 2) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    sTextoLimite = "Atingiu limite mensal em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            End If

            ' Monthly duration limits: 5 tempos for a Docente, 14 hours for others including
            ' half-days at 3.5. Example: 3 half-days plus 4 hours give 14.5 hours, so the hours
            ' message is appended.
            If (Docente) Then
                If (iTTempos >= 5) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    sTextoLimite &= "Atingiu limite mensal (tempos) em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            Else
                If (dTHoras >= 14) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    sTextoLimite &= "Atingiu limite mensal (horas) em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            End If

            ' Totals run over every month in the result, not only the DataFim month.
            ' dDuracaoFaltas mixes tempos and hours in one number and is only compared for
            ' teaching staff.
            iNumFaltas += iTFaltas
            dDuracaoFaltas += iTTempos + dTHoras
        Next

        ' Annual day limits: 7 full days for a Docente, 13 for others. Reaching one replaces any
        ' monthly text with the annual message.
        If (Docente) Then
            If (iNumFaltas >= 7) Then
                atingiuLimite = True
                sTextoLimite = "Atingiu limite anual de dias." & vbCrLf
            End If
        Else
            If (iNumFaltas >= 13) Then
                atingiuLimite = True
                sTextoLimite = "Atingiu limite anual de dias." & vbCrLf
            End If
        End If

        ' For a Docente, 20 or more combined tempos and hours over the range also reaches the
        ' limit. This assignment runs last, so its message replaces all earlier text. Example: 12
        ' tempos plus 8 hours gives 20.
        If (Docente) Then
            If (dDuracaoFaltas >= 20) Then
                atingiuLimite = True
                sTextoLimite = "Atingiu limite anual de tempos."
            End If
        End If

        Return Tuple.Create(atingiuLimite, sTextoLimite)
    End Function

    ''' <summary>
    ''' Batch version over all staff. Teaching and non-teaching staff each get their own date range,
    ''' and the result lists one entry per reached limit, ordered by name. Its thresholds use strict
    ''' greater-than for the monthly checks, unlike the per-employee overload.
    ''' </summary>
    Public Function CheckFaltas102AtingiuLimite(ByVal DataInicioDocente As Date, ByVal DataFimDocente As Date,
                                                ByVal DataInicioNaoDocente As Date, ByVal DataFimNaoDocente As Date) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim LDTO As New List(Of DTOValidadorPessoalDadosFunc)

        Dim util As New GLOBAL_.UtilService

        ' The literal 1 or 0 in the Docente column tags which half of the UNION each row came
        ' from, so the loop below does not need to read the Pessoal docente flag.
        Dim shtmpSQL As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & "1 as Docente, SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQL &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") AS Mes "
        shtmpSQL &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQL &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " INNER JOIN "
        shtmpSQL &= Tables.Pessoal & " ON " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " "
        ' SQLIsBetween receives the dates themselves rather than parameter names, so this query
        ' runs with SQL.EmptyParam and no named parameters.
        shtmpSQL &= "WHERE (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') AND (" & util.SQLIsBetween(FaltasFuncionario.Data_FaltaColumn.QualifiedName,
                                                                                                            DataInicioDocente.Date, DataFimDocente.Date) & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (51, 52)) "
        shtmpSQL &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " &
            "MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") "
        ' The second SELECT mirrors the first for non-teaching staff ('N') with their own date
        ' range; both halves must keep the same column list and order for the UNION to be valid.
        shtmpSQL &= "UNION "
        shtmpSQL &= "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & "0 AS Docente, SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQL &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") AS Mes "
        shtmpSQL &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQL &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " INNER JOIN "
        shtmpSQL &= Tables.Pessoal & " ON " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " "
        shtmpSQL &= "WHERE (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') AND (" & util.SQLIsBetween(FaltasFuncionario.Data_FaltaColumn.QualifiedName,
                                                                                                            DataInicioNaoDocente.Date, DataFimNaoDocente.Date) & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (51, 52)) "
        shtmpSQL &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " &
            "MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") "
        ' The result has one row per employee and month, with the per-month aggregates of CodME 51
        ' and 52 absences.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.EmptyParam)

        ' Each distinct employee id is processed once; the inner Select gathers that employee's
        ' monthly rows.
        Dim lFuncs As List(Of Integer) = dt.ColumnAsList("Pk_Pessoal").Distinct().ToList()
        For Each iPKFunc As Integer In lFuncs
            Dim iNumFaltas As Integer = 0
            Dim dDuracaoFaltas As Double = 0

            Dim bFuncDocente As Boolean = False
            Dim sNomeFunc As String = ""
            Dim iNumProc As Integer = 0

            ' DataTable.Select filters this employee's rows and sorts them by month number
            ' descending, so months are visited from December backward.
            For Each dr As DataRow In dt.[Select]("PK_Pessoal = " & CStr(iPKFunc), "Mes DESC")
                ' Docente, name and process number are the same on every row of one employee; they
                ' are re-read each time so the values are set even when the loop exits on the
                ' first row.
                bFuncDocente = dr.Try("Docente", 0) = 1
                sNomeFunc = dr.Try(Of String)("Nome", "")
                iNumProc = dr.Try("NumProc", 0)

                Dim iMes As Integer = dr.Try("Mes", 0)
                Dim iTFaltas As Integer = dr.Try("TFaltas", 0)
                Dim iTTempos As Integer = dr.Try("TTempos", 0)
                Dim dTHoras As Double = dr.Try(Of Double)("THoras", 0)
                Dim iTMeioDia As Integer = dr.Try("TMeioDia", 0)

                ' Half-days count 3.5 hours each for non-teaching staff, as in the per-employee
                ' check.
                If (Not bFuncDocente) Then
                    dTHoras += (3.5 * iTMeioDia)
                End If

                ' Here the monthly limits apply to any month, not just the latest, and need
                ' strictly more than 1 day for a Docente or 2 days for others.
                If (bFuncDocente) Then
                    If (iTFaltas > 1) Then
                        LDTO.Add(New DTOValidadorPessoalDadosFunc(iPKFunc, iNumProc, sNomeFunc, bFuncDocente,
                                                                      "Atingiu limite mensal em " & util.DaNomeMes(iMes, False) & "."))
                        ' Exit For stops scanning this employee's months after the first monthly
                        ' breach, so at most one monthly entry is added and the annual totals
                        ' below only include the months visited before the breach.
                        Exit For
                    End If
                Else
                    If (iTFaltas > 2) Then
                        LDTO.Add(New DTOValidadorPessoalDadosFunc(iPKFunc, iNumProc, sNomeFunc, bFuncDocente,
                                                                      "Atingiu limite mensal em " & util.DaNomeMes(iMes, False) & "."))
                        Exit For
                    End If
                End If

                ' Monthly duration limits: more than 5 tempos for a Docente, more than 14 hours
                ' for others. Example: 4 half-days (14 hours) plus 1 hour gives 15, which adds the
                ' hours entry.
                If (bFuncDocente) Then
                    If (iTTempos > 5) Then
                        LDTO.Add(New DTOValidadorPessoalDadosFunc(iPKFunc, iNumProc, sNomeFunc, bFuncDocente,
                                                                      "Atingiu limite mensal (tempos) em " & util.DaNomeMes(iMes, False) & "."))
                        Exit For
                    End If
                Else
                    If (dTHoras > 14) Then
                        LDTO.Add(New DTOValidadorPessoalDadosFunc(iPKFunc, iNumProc, sNomeFunc, bFuncDocente,
                                                                      "Atingiu limite mensal (horas) em " & util.DaNomeMes(iMes, False) & "."))
                        Exit For
                    End If
                End If

                ' The running totals only include months that passed the monthly checks, because a
                ' breach exits before reaching these lines.
                iNumFaltas += iTFaltas
                dDuracaoFaltas += iTTempos + dTHoras
            Next

            ' For a Docente the annual day limit is tested first and the tempos limit only when
            ' the day limit is not reached, so at most one annual entry is added; an employee can
            ' still appear twice, once for a month and once for the year.
            If (bFuncDocente) Then
                If (iNumFaltas >= 7) Then
                    LDTO.Add(New DTOValidadorPessoalDadosFunc(iPKFunc, iNumProc, sNomeFunc, bFuncDocente,
                                                                  "Atingiu limite anual de dias."))
                Else
                    If (dDuracaoFaltas >= 20) Then
                        LDTO.Add(New DTOValidadorPessoalDadosFunc(iPKFunc, iNumProc, sNomeFunc, bFuncDocente,
                                                                      "Atingiu limite anual de tempos."))
                    End If
                End If
            Else
                ' Non-teaching staff have only the annual day limit of 13; there is no annual
                ' hours check in this batch.
                If (iNumFaltas >= 13) Then
                    LDTO.Add(New DTOValidadorPessoalDadosFunc(iPKFunc, iNumProc, sNomeFunc, bFuncDocente,
                                                                  "Atingiu limite anual de dias."))
                End If
            End If
        Next

        ' Sorting by name interleaves teaching and non-teaching staff and keeps each employee's
        ' entries next to each other.
        Return LDTO.OrderBy(Function(x) x.Nome_Funcionario).ToList()
    End Function
#End Region

#Region "Faltas Doença"
    ''' <summary>
    ''' Decides whether a new sickness absence period from DataInicioMarcacao to DataFimMarcacao
    ''' pushes an employee with the CGA discount to the 55-day mark. The earlier days must form one
    ''' unbroken chain of full days ending the day before the new period.
    ''' </summary>
    Public Function CheckFaltasDoencaPedirJuntaMedica(ByVal FKPessoal As Integer, ByVal DataInicio As Date, ByVal DataInicioMarcacao As Date, ByVal DataFimMarcacao As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService
        Dim serPessoal As New PessoalService

        ' Employees without the CGA discount are never flagged; the query is not run for them.
        If (Not serPessoal.VerificaPessoaTemDescontoCGA(FKPessoal)) Then
            Return Tuple.Create(False, "")
        End If

        Dim sCampos As String = "SELECT " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
        sCampos &= "FROM " & Tables.Falta & " INNER JOIN "
        sCampos &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        ' Only absence types with CodME 1, 8, 9, 10, 11 or 19 count as days of this chain.
        sCampos &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (1, 8, 9, 10, 11, 19)) "
        ' Only full days are read: rows with any tempo, hours or half-day are excluded, so a
        ' partial day breaks the chain.
        sCampos &= "AND ((isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) = 0 AND isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) = 0 AND isnull(" &
                                FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) = 0)) "
        sCampos &= "ORDER BY " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " DESC "
        ' The search ends the day before DataInicioMarcacao, so days being marked now are not read
        ' from the table and are counted by the loop at the end instead.
        Dim dtPesquisa As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sCampos, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal),
                                            SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DateAdd(DateInterval.Day, -1, DataInicioMarcacao).Date))

        Dim iCountFalta As Integer = 0
        Dim dLastData As New Date()
        ' dPrimeiraData defaults to today. With no earlier rows, the adjacency check below only
        ' passes when the new period starts tomorrow.
        Dim dPrimeiraData As Date = Date.Now.Date
        Dim bFaltasDescontinuas As Boolean = False
        For Each dr As DataRow In dtPesquisa.Rows
            Dim dDtFalta As Date = dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date
            ' Rows arrive newest first. The first row fixes dPrimeiraData as the most recent
            ' earlier day and starts the count at 1.
            If (iCountFalta = 0) Then
                dLastData = dDtFalta
                dPrimeiraData = dDtFalta
                iCountFalta += 1
            Else
                ' Each following row must be exactly one day before the previous one. Example:
                ' 10-03 then 09-03 continues the chain; 10-03 then 07-03 is a gap, and any gap
                ' means the method returns False.
                If (Not DateDiff(DateInterval.Day, dDtFalta, dLastData) = 1) Then
                    bFaltasDescontinuas = True
                    Exit For
                End If
                dLastData = dDtFalta
                iCountFalta += 1
            End If
        Next

        If (bFaltasDescontinuas) Then
            Return Tuple.Create(False, "")
        End If

        ' More than 60 earlier consecutive days makes the method return False without counting the
        ' new period.
        If (iCountFalta > 60) Then
            Return Tuple.Create(False, "")
        End If

        ' The most recent earlier day must be exactly one day before the new period starts;
        ' otherwise the new days do not continue the chain and False is returned.
        If (Not DateDiff(DateInterval.Day, dPrimeiraData, DataInicioMarcacao) = 1) Then
            Return Tuple.Create(False, "")
        End If

        ' Each day of the new period adds one to the chain, and the limit is reached as soon as
        ' the total hits 55. Example: 52 earlier days and a 4-day period give 53, 54, 55,
        ' returning True on the third day.
        Dim dI As Date = DataInicioMarcacao
        Do While (dI <= DataFimMarcacao)
            iCountFalta += 1
            If (iCountFalta >= 55) Then
                Return Tuple.Create(True, "Atingiu limite")
            End If
            dI = dI.AddDays(1.0)
        Loop

        Return Tuple.Create(False, "")
    End Function
#End Region

#Region "Check Faltas F12"
    ''' <summary>
    ''' Same chain logic as the sickness check, for CodME 12 only, with a limit of 90 days and a
    ''' cut-off of more than 90 earlier days. The employee must have the CGA discount.
    ''' </summary>
    Public Function CheckFaltasF12AtingiuLimite(ByVal FKPessoal As Integer, ByVal DataInicio As Date, ByVal DataInicioMarcacao As Date, ByVal DataFimMarcacao As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService
        Dim serPessoal As New PessoalService

        If (Not serPessoal.VerificaPessoaTemDescontoCGA(FKPessoal)) Then
            Return Tuple.Create(False, "")
        End If

        Dim sCampos As String = "SELECT " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
        sCampos &= "FROM " & Tables.Falta & " INNER JOIN "
        sCampos &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        sCampos &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (12)) "
        sCampos &= "AND ((isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) = 0 AND isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) = 0 AND isnull(" &
                                FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) = 0)) "
        sCampos &= "ORDER BY " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " DESC "

        ' The search again ends the day before DataInicioMarcacao, so only earlier days are read
        ' and the new period is counted by the final loop.
        Dim dtPesquisa As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sCampos, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DateAdd(DateInterval.Day, -1, DataInicioMarcacao).Date))

        Dim iCountFalta As Integer = 0
        Dim dLastData As New Date()
        Dim dPrimeiraData As Date = Date.Now.Date
        Dim bFaltasDescontinuas As Boolean = False
        For Each dr As DataRow In dtPesquisa.Rows
            Dim dDtFalta As Date = dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date
            If (iCountFalta = 0) Then
                dLastData = dDtFalta
                dPrimeiraData = dDtFalta
                iCountFalta += 1
            Else
                If (Not DateDiff(DateInterval.Day, dDtFalta, dLastData) = 1) Then
                    bFaltasDescontinuas = True
                    Exit For
                End If
                dLastData = dDtFalta
                iCountFalta += 1
            End If
        Next

        If (bFaltasDescontinuas) Then
            Return Tuple.Create(False, "")
        End If

        ' More than 90 earlier consecutive days returns False. Exactly 90 passes this check and is
        ' then flagged by the first new day.
        If (iCountFalta > 90) Then
            Return Tuple.Create(False, "")
        End If

        If (Not DateDiff(DateInterval.Day, dPrimeiraData, DataInicioMarcacao) = 1) Then
            Return Tuple.Create(False, "")
        End If

        Dim dI As Date = DataInicioMarcacao
        Do While (dI <= DataFimMarcacao)
            iCountFalta += 1
            ' The limit is reached when earlier days plus new days reach 90. Example: 88 earlier
            ' days and a 3-day period return True on the second new day (90).
            If (iCountFalta >= 90) Then
                Return Tuple.Create(True, "Atingiu limite")
            End If
            dI = dI.AddDays(1.0)
        Loop

        Return Tuple.Create(False, "")
    End Function
#End Region

#Region "Check Faltas F49"
    ''' <summary>
    ''' Checks CodME 49 absences of one employee against a monthly limit of 12 in the month of
    ''' DataFim. Each full day counts as 7 toward both tempos and hours.
    ''' </summary>
    Public Function CheckFaltasF49AtingiuLimite(ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal DataInicio As Date, ByVal DataFim As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService
        Dim atingiuLimite As Boolean = False
        Dim sTextoLimite As String = ""

        Dim shtmpSQL As String = "SELECT SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQL &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") AS Mes "
        shtmpSQL &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQL &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        shtmpSQL &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (49)) "
        shtmpSQL &= "GROUP BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") "
        shtmpSQL &= "ORDER BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") DESC "

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))

        For Each dr As DataRow In dt.Rows
            Dim iMes As Integer = dr.Try("Mes", 0)
            Dim iTFaltas As Integer = dr.Try("TFaltas", 0)
            Dim iTTempos As Integer = dr.Try("TTempos", 0)
            Dim dTHoras As Double = dr.Try(Of Double)("THoras", 0)
            Dim iTMeioDia As Integer = dr.Try("TMeioDia", 0)

            ' Full days are converted before the check: 7 per day is added to both the tempos and
            ' the hours totals. Example: 1 full day plus 5 tempos gives 12 tempos for a Docente.
            iTTempos += (7 * iTFaltas)
            dTHoras += (7 * iTFaltas)
            If (Not Docente) Then
                dTHoras += (3.5 * iTMeioDia)
            End If

            ' A Docente is compared on tempos and others on hours including half-days at 3.5, both
            ' against 12 and only for the DataFim month. Each matching month appends its own
            ' message.
            If (Docente) Then
                If (iTTempos >= 12) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    sTextoLimite &= "Atingiu limite mensal (tempos) em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            Else
                If (dTHoras >= 12) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    sTextoLimite &= "Atingiu limite mensal (horas) em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            End If
        Next

        Return Tuple.Create(atingiuLimite, sTextoLimite)
    End Function
#End Region

#Region "Check Faltas F50"
    ''' <summary>
    ''' Checks CodME 50 absences against a monthly limit of 4 full days, a monthly duration of 28
    ''' and an annual duration of 231, where each full day counts as 7 tempos or hours.
    ''' </summary>
    Public Function CheckFaltasF50AtingiuLimite(ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal DataInicio As Date, ByVal DataFim As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService
        Dim atingiuLimite As Boolean = False
        Dim sTextoLimite As String = ""

        Dim shtmpSQL As String = "SELECT SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQL &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") AS Mes "
        shtmpSQL &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQL &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        shtmpSQL &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (50)) "
        shtmpSQL &= "GROUP BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") "
        shtmpSQL &= "ORDER BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") DESC "

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))

        Dim iTotalTempos As Integer = 0
        Dim dTotalHoras As Double = 0
        For Each dr As DataRow In dt.Rows
            Dim iMes As Integer = dr.Try("Mes", 0)
            Dim iTFaltas As Integer = dr.Try("TFaltas", 0)
            Dim iTTempos As Integer = dr.Try("TTempos", 0)
            Dim dTHoras As Double = dr.Try(Of Double)("THoras", 0)
            Dim iTMeioDia As Integer = dr.Try("TMeioDia", 0)

            If (Not Docente) Then
                dTHoras += (3.5 * iTMeioDia)
            End If

            ' The day limit is tested before full days are converted to 7 each, so TFaltas here is
            ' still a count of days. Four full days in the DataFim month reach it and replace the
            ' text.
            If (iTFaltas >= 4) AndAlso (iMes = DataFim.Month) Then
                atingiuLimite = True
                sTextoLimite = "Atingiu limite mensal em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
            End If

            ' Full days are now added as 7 each. Example: 3 full days and 7 tempos give 28 tempos,
            ' which reaches the monthly duration limit for a Docente.
            iTTempos += (iTFaltas * 7)
            dTHoras += (iTFaltas * 7)

            If (Docente) Then
                If (iTTempos >= 28) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    sTextoLimite &= "Atingiu limite mensal (tempos) em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            Else
                If (dTHoras >= 28) AndAlso (iMes = DataFim.Month) Then
                    atingiuLimite = True
                    sTextoLimite &= "Atingiu limite mensal (horas) em " & util.DaNomeMes(iMes, False) & "." & vbCrLf
                End If
            End If

            ' Both totals collect every month of the range, including the 7-per-day conversion,
            ' whether the employee is teaching or not.
            iTotalTempos += iTTempos
            dTotalHoras += dTHoras
        Next

        ' The annual limit is reached when either the tempos total or the hours total reaches 231.
        ' Example: 33 full days give 231 on both totals.
        If (iTotalTempos >= 231) OrElse (dTotalHoras >= 231) Then
            atingiuLimite = True
            sTextoLimite &= "Atingiu limite anual."
        End If

        Return Tuple.Create(atingiuLimite, sTextoLimite)
    End Function
#End Region

#Region "Check Faltas F48"
    ''' <summary>
    ''' Checks CodME 48 absences against an annual duration of 15 summed over all months in the
    ''' range, with no monthly check.
    ''' </summary>
    Public Function CheckFaltasF48AtingiuLimite(ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal DataInicio As Date, ByVal DataFim As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService
        Dim atingiuLimite As Boolean = False
        Dim sTextoLimite As String = ""

        Dim shtmpSQL As String = "SELECT SUM(CASE WHEN (isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) <> 0 OR "
        shtmpSQL &= "isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 0 ELSE 1 END) AS TFaltas, SUM(CAST(CASE WHEN (isnull(" &
            FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) <> 0) THEN 1 ELSE 0 END AS INT)) "
        shtmpSQL &= "AS TMeioDia, SUM(ISNULL(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0)) AS THoras, SUM(ISNULL(" &
            FaltasFuncionario.TempoColumn.QualifiedName & ", 0)) AS TTempos, MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") AS Mes "
        shtmpSQL &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQL &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        shtmpSQL &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.CodMEColumn.QualifiedName & " IN (48)) "
        shtmpSQL &= "GROUP BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") "
        shtmpSQL &= "ORDER BY MONTH(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") DESC "

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))

        Dim dDuracaoFaltas As Double = 0
        For Each dr As DataRow In dt.Rows
            Dim iMes As Integer = dr.Try("Mes", 0)
            Dim iTFaltas As Integer = dr.Try("TFaltas", 0)
            Dim iTTempos As Integer = dr.Try("TTempos", 0)
            Dim dTHoras As Double = dr.Try(Of Double)("THoras", 0)
            Dim iTMeioDia As Integer = dr.Try("TMeioDia", 0)

            ' A Docente's full days become 7 tempos each; for others they become 7 hours each and
            ' half-days add 3.5 hours.
            If (Docente) Then
                iTTempos += (7 * iTFaltas)
            Else
                dTHoras += (7 * iTFaltas)
                dTHoras += (3.5 * iTMeioDia)
            End If

            ' Tempos and hours are added into one number, so a Docente's recorded hours also count
            ' toward the 15. Example: 2 full days for a non-Docente give 14 hours, one half-day
            ' more gives 17.5.
            dDuracaoFaltas += iTTempos + dTHoras
        Next

        ' Reaching 15 sets the flag; the message says tempos for a Docente and hours for others.
        If (dDuracaoFaltas >= 15) Then
            If (Docente) Then
                atingiuLimite = True
                sTextoLimite = "Atingiu limite anual de tempos."
            Else
                atingiuLimite = True
                sTextoLimite = "Atingiu limite anual de horas."
            End If
        End If

        Return Tuple.Create(atingiuLimite, sTextoLimite)
    End Function
#End Region

#Region "Check F123"
    ''' <summary>
    ''' Flags F123 full-day absences when three consecutive days occur or when the days form two or
    ''' more separate periods within DataInicio's year.
    ''' </summary>
    Public Function CheckFaltasF123AtingiuLimite(ByVal FKPessoal As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService

        Dim shtmpSQL As String = "SELECT " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
        shtmpSQL &= "FROM " & Tables.Falta & " INNER JOIN "
        shtmpSQL &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        ' The absence type is chosen by its letter, not by CodME, and only full-day rows are read.
        shtmpSQL &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" &
            util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.LetraColumn.QualifiedName & " = 'F123') "
        shtmpSQL &= "AND ((isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) = 0 AND isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) = 0 AND isnull(" &
                                FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) = 0)) "
        shtmpSQL &= "ORDER BY " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " DESC "

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal),
                                    SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))

        Dim iNumDiasSeguidos As Integer = 0
        Dim dLastData As Date = Date.MinValue
        Dim iNumPeriodos As Integer = 0

        'Ao longo do ano podem ocorrer multiplos períodos não consecutivos para uma dada falta. Exemplo: 29-05-2023, 30-05-2023, 18-06-2023
        For Each dr As DataRow In dt.Rows
            Dim dDtFalta As Date = dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date
            If dDtFalta.Year <> DataInicio.Year Then
                Continue For
            End If

            ' Before the first kept row, dLastData is set to that row's own date. The difference
            ' is then 0, so the first row opens period 1 with a run of 1 day.
            If iNumDiasSeguidos = 0 AndAlso dLastData = Date.MinValue Then
                dLastData = dDtFalta
            End If

            ' Rows are newest first. A row one day before the previous starts or extends a run;
            ' any other gap opens a new period and resets the run to 1. Example: 18-06, 30-05
            ' gives two periods after the second row.
            If Not DateDiff(DateInterval.Day, dDtFalta, dLastData) = 1 Then
                iNumPeriodos += 1
                iNumDiasSeguidos = 1
            Else
                iNumDiasSeguidos += 1
            End If

            ' The loop stops at the first limit reached, so later rows cannot change which message
            ' is returned.
            If iNumPeriodos >= 2 OrElse iNumDiasSeguidos >= 3 Then
                Exit For
            End If

            dLastData = dDtFalta
        Next

        ' The consecutive-days message wins over the periods message. Example: 31-05, 30-05, 29-05
        ' reaches three days in one period and returns the first message.
        If (iNumDiasSeguidos >= 3) Then
            Return Tuple.Create(True, "Atingiu limite de dias seguidos")
        End If

        If (iNumPeriodos >= 2) Then
            Return Tuple.Create(True, "Atingiu limite de períodos no ano")
        End If

        Return Tuple.Create(False, "")
    End Function
#End Region

#Region "Check F129"
    ''' <summary>
    ''' Flags F129 full-day absences when three consecutive days fall within DataInicio's year.
    ''' Unlike F123 there is no limit on the number of periods.
    ''' </summary>
    Public Function CheckFaltasF129AtingiuLimite(ByVal FKPessoal As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As Tuple(Of Boolean, String)
        Dim util As New GLOBAL_.UtilService

        Dim sCampos As String = "SELECT " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
        sCampos &= "FROM " & Tables.Falta & " INNER JOIN "
        sCampos &= Tables.FaltasFuncionario & " ON " & Falta.Pk_FaltaColumn.QualifiedName & " = " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " "
        sCampos &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" &
            Falta.LetraColumn.QualifiedName & " = 'F129') "
        sCampos &= "AND ((isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ", 0) = 0 AND isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ", 0) = 0 AND isnull(" &
                                FaltasFuncionario.MeioDiaColumn.QualifiedName & ", 0) = 0)) "
        sCampos &= "ORDER BY " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " DESC "
        Dim dtPesquisa As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sCampos, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))

        Dim iNumDiasSeguidos As Integer = 0
        Dim dLastData As Date = Date.MinValue
        For Each dr As DataRow In dtPesquisa.Rows
            Dim dDtFalta As Date = dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date
            ' Dates outside DataInicio's year are ignored.
            If dDtFalta.Year <> DataInicio.Year Then
                Continue For
            End If

            If (iNumDiasSeguidos = 0) AndAlso (dLastData = Date.MinValue) Then
                dLastData = dDtFalta
            End If

            ' Any gap resets the run to 1, so only an unbroken three-day run inside one streak
            ' reaches the limit; the first kept row also starts at 1 because its difference to
            ' itself is 0.
            If (Not DateDiff(DateInterval.Day, dDtFalta, dLastData) = 1) Then
                iNumDiasSeguidos = 1
            Else
                iNumDiasSeguidos += 1
            End If

            If (iNumDiasSeguidos >= 3) Then
                Exit For
            End If

            dLastData = dDtFalta
        Next

        If (iNumDiasSeguidos >= 3) Then
            Return Tuple.Create(True, "Atingiu limite de dias seguidos")
        End If

        Return Tuple.Create(False, "")
    End Function
#End Region

#End Region

#Region "Mapa de faltas docentes e não docentes para a segurança social em excel"
    ''' <summary>
    ''' Builds the teaching-staff vacation map for the school year ending in AnoCivil. Columns are
    ''' name, group, group code, one column per date that anyone marked, then totals. Each row marks
    ''' recorded vacation days with X and requested days with P. Returns Nothing when no row is
    ''' produced.
    ''' </summary>
    Public Function MapaFeriasExcel_Docente(ByVal AnoCivil As Integer, ByVal AnoLetivoTexto As String, ByVal IDGrupo As Integer, ByVal PKEscola As Integer, ByVal SoDocentesComFaltas As Boolean, ByVal EscolaMocambique As Boolean, ByVal IncluirPedidosFerias As Boolean) As DataTable
        Dim SSService As New SegurancaSocialService
        Dim util As New GLOBAL_.UtilService
        Dim fService As New FaltasService
        Dim iIdFaltaFerias As Integer = fService.DaIDFaltaPelaLetra("F94")
        ' The id list mixes three fixed Falta ids with the F94 id looked up at run time; it is
        ' pasted into the SQL text, not passed as a parameter.
        Dim sIdsFaltas As String = "(56, 44, 62," & CStr(iIdFaltaFerias) & ")"
        ' The period runs from 16 September of the previous year to 15 September of AnoCivil. For
        ' AnoCivil 2024 that is 16-09-2023 to 15-09-2024.
        Dim dDataInicioAnoCivil As Date = New Date(AnoCivil - 1, 9, 16).Date
        Dim dDataFimAnoCivil As Date = New Date(AnoCivil, 9, 15).Date
        ' Builds the year label used to match PessoalTempoServico.AnoDescricao. For AnoCivil 2024
        ' it is "2023/24".
        Dim sTextoAnoCivil As String = CStr(AnoCivil - 1) & "/" & Mid(CStr(AnoCivil), 3, 2)

        'Pk_Pessoal, Nome, Nome Grupo (Codigo Grupo), Dia (1), ..., Dia (n)
        Dim shtmpSQL As String = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, FaltasFuncionario.Columns.Data_Falta, "MONTH(" & FaltasFuncionario.Columns.Data_Falta & ") AS Mes",
                                           "DAY(" & FaltasFuncionario.Columns.Data_Falta & ") AS Dia", FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas).
            From(FaltasFuncionario.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, FaltasFuncionario.Id_FuncionarioColumn).
            LeftOuterJoin(CodigosGrupo.CodGrupoColumn, DALPESSOAL.Pessoal.GrColumn).BuildSqlStatement()
        ' Only rows with no tempos count as a vacation day for teaching staff; partial-day rows
        ' are left off the map.
        shtmpSQL &= "WHERE (" & util.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "DataInicio", "DataFim") & ") AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') AND (" &
            FaltasFuncionario.Columns.Id_Falta & " IN " & sIdsFaltas & ") AND ((" &
            FaltasFuncionario.Columns.Tempo & " IS NULL) OR (" & FaltasFuncionario.Columns.Tempo & " = 0)) "
        ' The group and school filters are only added when non-zero, but both parameters are
        ' always passed to SQL.Q; unused parameters are simply not referenced by the text.
        If (IDGrupo <> 0) Then shtmpSQL &= " AND (" & CodigosGrupo.Pk_CodigoGrupoColumn.QualifiedName & " = @IDGrupo) "
        If (PKEscola <> 0) Then shtmpSQL &= " AND (" & DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & " = @PKEscola) "
        shtmpSQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " "
        Dim dtDatasFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Date)("DataInicio", dDataInicioAnoCivil),
                                               SQL.Parameter(Of Date)("DataFim", dDataFimAnoCivil), SQL.Parameter(Of Integer)("IDGrupo", IDGrupo), SQL.Parameter(Of Integer)("PKEscola", PKEscola))
        ' The distinct absence dates form the base column set. lTodasDatas is a separate list, so
        ' adding request dates below does not alter lDatas.
        Dim lDatas As List(Of Date) = dtDatasFaltas.Distinct(Of Date)("Data_Falta").ToList()
        Dim lTodasDatas As List(Of Date) = lDatas.Clone()

        Dim dtFeriasMarcadas As New DataTable()
        ' When requests are included, dates of 'Pedido de Férias' communications are read with the
        ' same filters and merged into the date columns.
        If (IncluirPedidosFerias) Then
            shtmpSQL = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "MONTH(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Mes",
                                 "DAY(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Dia", ComunicacaoFalta.MeioDiaColumn.QualifiedName, ComunicacaoFalta.HorasColumn.QualifiedName).
                From(ComunicacaoFalta.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn).
                LeftOuterJoin(CodigosGrupo.CodGrupoColumn, DALPESSOAL.Pessoal.GrColumn).BuildSqlStatement()
            shtmpSQL &= "WHERE (" & util.SQLIsBetweenParam(ComunicacaoFalta.Columns.DiaFalta, "DataInicio", "DataFim") & ") AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') AND (" &
                ComunicacaoFalta.Columns.IDFalta & " IN " & sIdsFaltas & ") AND ((" &
                ComunicacaoFalta.Columns.Tempos & " IS NULL) OR (" & ComunicacaoFalta.Columns.Tempos & " = 0)) "
            shtmpSQL &= "AND (" & ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " = 'Pedido de Férias') "
            If (IDGrupo <> 0) Then shtmpSQL &= " AND (" & CodigosGrupo.Pk_CodigoGrupoColumn.QualifiedName & " = @IDGrupo) "
            If (PKEscola <> 0) Then shtmpSQL &= " AND (" & DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & " = @PKEscola) "
            shtmpSQL &= "ORDER BY " & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & " "
            dtFeriasMarcadas = SQL.Q([Shared].BdItem.Pessoal, shtmpSQL, SQL.Parameter(Of Date)("DataInicio", dDataInicioAnoCivil), SQL.Parameter(Of Date)("DataFim", dDataFimAnoCivil),
                                     SQL.Parameter(Of Integer)("IDGrupo", IDGrupo), SQL.Parameter(Of Integer)("PKEscola", PKEscola))
            ' Each requested date is added only when not already present, so every date yields one
            ' column.
            For Each dr As DataRow In dtFeriasMarcadas.Rows
                Dim dDiaTModificar As Date = dr.Try(Of Date)("DiaFalta", New Date(1900, 1, 1)).Date
                If Not lTodasDatas.Contains(dDiaTModificar) Then
                    lTodasDatas.Add(dDiaTModificar)
                End If
            Next
        End If

        ' Sorting puts the date columns in calendar order regardless of which query supplied each
        ' date.
        lTodasDatas.Sort()

        Dim dt As New DataTable()
        dt.Columns.Add("Nome Docente", GetType(String))
        dt.Columns.Add("Grupo Docência", GetType(String))
        dt.Columns.Add("Codigo Grupo", GetType(String))

        ' Column headers are dd-mm-yyyy with zero padding. Example: 5 March 2024 gives
        ' "05-03-2024". The per-person loop must walk lTodasDatas in the same order to line up its
        ' cells.
        For i As Integer = 0 To lTodasDatas.Count - 1
            Dim sDia As String = If(lTodasDatas(i).Day < 10, "0", "") & CStr(lTodasDatas(i).Day)
            Dim sMes As String = If(lTodasDatas(i).Month < 10, "0", "") & CStr(lTodasDatas(i).Month)
            dt.Columns.Add(sDia & "-" & sMes & "-" & CStr(lTodasDatas(i).Year), GetType(String))
        Next

        ' The closing columns must match, in count and order, the values appended to each row
        ' further down: total, optional requests, entitlement.
        dt.Columns.Add("Dias Total", GetType(Integer))
        If IncluirPedidosFerias Then
            dt.Columns.Add("Dias Pedidos", GetType(Integer))
        End If
        dt.Columns.Add("Dias Direito", GetType(Integer))

        dt.AcceptChanges()

        ' One aggregated row per teaching employee for the year label, with vacation entitlement
        ' figures and funding-source hour totals summed over PessoalTempoServico rows. Deleted
        ' staff are excluded.
        Dim dtFerias As DataSet = DB.Select([Aggregate].GroupBy(DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.Id_CategoriaColumn, "IDCategoria"),
                             [Aggregate].GroupBy(DALPESSOAL.Pessoal.NomeColumn, "Nome"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.EscolaColumn, "EscolaExerce"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.NumprocColumn, "Processo"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.DocenteColumn, "Docente"), [Aggregate].Sum(PessoalTempoServico.FeriasConcedidasColumn, "FeriasConcedidas"),
                             [Aggregate].Sum(PessoalTempoServico.FeriasAcumuladasColumn, "FeriasAcumuladas"), [Aggregate].Sum(PessoalTempoServico.FeriasGozadasColumn, "FeriasGozadas"),
                             [Aggregate].Sum(PessoalTempoServico.FeriasFaltasColumn, "FeriasFaltas"), [Aggregate].GroupBy(CodigosGrupo.Pk_CodigoGrupoColumn, "PKCodGrupo"),
                             [Aggregate].GroupBy(CodigosGrupo.CodGrupoColumn, "CodGrupo"), [Aggregate].GroupBy(CodigosGrupo.DescricaoGrupoColumn, "NomeGrupo"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn, "DataCessacao"),
                             [Aggregate].Sum(PessoalTempoServico.HorarioFonteFinanc111Column, "FF111"), [Aggregate].Sum(PessoalTempoServico.HorarioFonteFinanc123Column, "FF123"), [Aggregate].Sum(PessoalTempoServico.HorarioFonteFinanc242Column, "FF242")).
            From(PessoalTempoServico.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn).LeftOuterJoin(CodigosGrupo.CodGrupoColumn, DALPESSOAL.Pessoal.GrColumn).
            Where(PessoalTempoServico.Columns.AnoDescricao).IsEqualTo(sTextoAnoCivil).And(DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo("S").And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()

        Dim lPessoalEscola As List(Of Integer) = dtFerias.Tables(0).Distinct("PK_Pessoal").ToList()

        ' A -1 is added when no employee was found, so the list handed to PrintMapa085 is never
        ' empty.
        If lPessoalEscola.Count() = 0 Then lPessoalEscola.Add(-1)

        Dim lTabFeriasMocambique As List(Of DataTable) = New ImpressoesService().PrintMapa085(AnoCivil, AnoLetivoTexto, lPessoalEscola, False, False, EscolaMocambique)

        For Each drPessoal As DataRow In dtFerias.Tables(0).Rows
            Dim dHorario111 As Double = util.TryGetValue(Of Double)(drPessoal("FF111"), 0)
            Dim dHorario123 As Double = util.TryGetValue(Of Double)(drPessoal("FF123"), 0)
            Dim dhorario242 As Double = util.TryGetValue(Of Double)(drPessoal("FF242"), 0)

            Dim iPKCodGrupo As Integer = util.TryGetValue(Of Integer)(drPessoal("PKCodGrupo"), 0)
            Dim iEscolaExerce As Integer = util.TryGetValue(Of Integer)(drPessoal("EscolaExerce"), 0)

            ' Group and school filters are applied again in memory, since this aggregate query
            ' does not filter by them.
            If ((IDGrupo <> 0) And (iPKCodGrupo <> IDGrupo)) Then Continue For
            If ((PKEscola <> 0) And (PKEscola <> iEscolaExerce)) Then Continue For
            ' Staff whose hours come only from the FF123 source are left out of the map.
            If (dHorario111 = 0 And dhorario242 = 0 And dHorario123 <> 0) Then Continue For
            Dim sDataCessacao As String = util.TryGetValue(Of String)(drPessoal("DataCessacao"), "")
            ' Staff with a cessation date are kept only when it falls after 30 June of AnoCivil.
            If (Not Trim(sDataCessacao) = "") Then
                If (Not GLOBAL_.UtilService.CDateMinha(sDataCessacao).Date > GLOBAL_.UtilService.CDateMinha("30-06-" & AnoCivil).Date) Then Continue For
            End If

            Dim nFeriasMarcadas As Integer = 0
            Dim nPossivelMarcarPedidosFerias As Integer = 0
            Dim lDataFeriasMarcadas As List(Of Date) = New List(Of Date)
            Dim lDataPedidosFeriasMarcadas As List(Of Date) = New List(Of Date)
            Dim nDiasFeriasPeriodo As Integer = 0

            Dim sCodGrupo As String = drPessoal.Try(Of String)("CodGrupo", "")
            Dim sNomeGrupo As String = drPessoal.Try(Of String)("NomeGrupo", "")
            If Trim(sCodGrupo) <> "" Then
                sNomeGrupo &= " (" & sCodGrupo & ")"
            End If

            ' With EscolaMocambique, entitlement is granted plus accumulated minus taken minus
            ' absences, floored at 0. Example: 22 + 3 - 10 - 2 gives 13. Only a result of 0 looks
            ' the employee up in the PrintMapa085 tables.
            If (EscolaMocambique) Then
                nDiasFeriasPeriodo = drPessoal.Try("FeriasConcedidas", 0) + drPessoal.Try("FeriasAcumuladas", 0) - drPessoal.Try("FeriasGozadas", 0) - drPessoal.Try("FeriasFaltas", 0)

                If (nDiasFeriasPeriodo < 0) Then
                    nDiasFeriasPeriodo = 0
                End If

                If (nDiasFeriasPeriodo = 0) Then
                    'buscar ao mapa de Moçambique
                    For i As Integer = 0 To lTabFeriasMocambique.Count - 1
                        Dim dtMocambique = lTabFeriasMocambique(i)
                        If (dtMocambique.Select("Processo = " & drPessoal.Try("Processo", 0)).Length > 0) Then
                            nDiasFeriasPeriodo = dtMocambique.Select("Processo = " & drPessoal.Try("Processo", 0))(0).Try("FeriasGozar", 0)
                            ' The matched table is removed from the list before leaving the loop,
                            ' so later employees are not searched in it. Removing after Exit For
                            ' is safe because the index loop ends immediately.
                            lTabFeriasMocambique.Remove(dtMocambique)
                            Exit For
                        End If
                    Next
                End If
            Else
                ' Without the flag the PrintMapa085 value comes first, and the granted days from
                ' the aggregate are used only when no table holds a nonzero value.
                For i As Integer = 0 To lTabFeriasMocambique.Count - 1
                    Dim dtMocambique = lTabFeriasMocambique(i)
                    If (dtMocambique.Select("Processo = " & drPessoal.Try("Processo", 0)).Length > 0) Then
                        nDiasFeriasPeriodo = dtMocambique.Select("Processo = " & drPessoal.Try("Processo", 0))(0).Try("FeriasGozar", 0)
                        lTabFeriasMocambique.Remove(dtMocambique)
                        Exit For
                    End If
                Next

                If (nDiasFeriasPeriodo = 0) Then
                    nDiasFeriasPeriodo = drPessoal.Try("FeriasConcedidas", 0)
                End If
            End If

            ' The employee's recorded and requested vacation dates are gathered from the earlier
            ' results by PK, so no query runs per employee.
            For Each dr As DataRow In dtDatasFaltas.[Select]("PK_Pessoal = " & CInt(drPessoal("PK_Pessoal")))
                lDataFeriasMarcadas.Add(dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date)
            Next
            If IncluirPedidosFerias Then
                For Each dr As DataRow In dtFeriasMarcadas.[Select]("PK_Pessoal = " & CInt(drPessoal("PK_Pessoal")))
                    lDataPedidosFeriasMarcadas.Add(dr.Try(Of Date)("DiaFalta", New Date(1900, 1, 1)).Date)
                Next
            End If

            Dim ltLinha As New List(Of String)
            ltLinha.Add(drPessoal("Nome"))
            ltLinha.Add(sNomeGrupo)
            ltLinha.Add(sCodGrupo)

            ' Each date cell gets X for a recorded day, P for a request, or empty. A recorded day
            ' wins when a request exists for the same date, so the P count excludes it.
            For i As Integer = 0 To lTodasDatas.Count - 1
                If (lDataFeriasMarcadas.Contains(lTodasDatas(i).Date)) Then
                    ltLinha.Add("X")
                    nFeriasMarcadas += 1
                ElseIf lDataPedidosFeriasMarcadas.Contains(lTodasDatas(i).Date) Then
                    ltLinha.Add("P")
                    nPossivelMarcarPedidosFerias += 1
                Else
                    ltLinha.Add("")
                End If
            Next

            'So vai mostrar resumos de faltas de ferias
            If SoDocentesComFaltas Then
                ' With the filter on, employees with neither recorded nor requested days in the
                ' period are left out entirely.
                If nFeriasMarcadas = 0 AndAlso nPossivelMarcarPedidosFerias = 0 Then
                    Continue For
                End If
            End If

            ' The counts are added to a list of strings and converted back by the DataTable, whose
            ' Integer columns parse them when the row is added.
            ltLinha.Add(nFeriasMarcadas)
            If IncluirPedidosFerias Then
                ltLinha.Add(nPossivelMarcarPedidosFerias)
            End If
            ltLinha.Add(nDiasFeriasPeriodo)
            ' The array length is 3 plus one per date plus 2 or 3 totals, matching the columns
            ' built above.
            dt.Rows.Add(ltLinha.ToArray())
            dt.AcceptChanges()
        Next

        ' Callers get Nothing rather than an empty table when no employee made it through the
        ' filters.
        If dt.Rows.Count = 0 Then Return Nothing

        Return dt
    End Function

    ''' <summary>
    ''' Builds the non-teaching vacation map for calendar year AnoCivil: name, category, one column
    ''' per marked date, then entitlement and marking totals. Mocambique and the request flag select
    ''' the data sources in the same way as the teaching map.
    ''' </summary>
    Public Function MapaFeriasExcel_NaoDocente(ByVal AnoCivil As Integer, ByVal IDCategoriaProfissional As Integer, ByVal PKEscola As Integer, ByVal SoNaoDocentesComFaltas As Boolean, ByVal Mocambique As Boolean, ByVal IncluirPedidosFerias As Boolean) As DataTable
        Dim SSService As New SegurancaSocialService
        Dim util As New GLOBAL_.UtilService
        Dim fService As New FaltasService
        Dim iIdFaltaFerias As Integer = fService.DaIDFaltaPelaLetra("F94")
        Dim sIdsFaltas As String = "(56, 44, 62," & CStr(iIdFaltaFerias) & ")"
        ' The period is the calendar year, from 1 January to 31 December of AnoCivil, and the year
        ' label is just the year number.
        Dim dDataInicioAnoCivil As Date = New Date(AnoCivil, 1, 1).Date
        Dim dDataFimAnoCivil As Date = New Date(AnoCivil, 12, 31).Date
        Dim sTextoAnoCivil As String = CStr(AnoCivil)

        'Pk_Funcionario, Nome do Funcionario, Categoria Profissional, Dia (1), ..., Dia (n)
        Dim shtmpSQL As String = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, FaltasFuncionario.Columns.Data_Falta,
                                           "MONTH(" & FaltasFuncionario.Columns.Data_Falta & ") AS Mes", "DAY(" & FaltasFuncionario.Columns.Data_Falta & ") AS Dia",
                                           FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas).
            From(FaltasFuncionario.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, FaltasFuncionario.Id_FuncionarioColumn).BuildSqlStatement()
        ' For non-teaching staff a vacation day is a row with no hours; tempos are not tested
        ' here.
        shtmpSQL &= "WHERE (" & util.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "DataInicio", "DataFim") & ") AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'N') AND (" &
            FaltasFuncionario.Columns.Id_Falta & " IN " & sIdsFaltas & ") AND ((" &
            FaltasFuncionario.Columns.Horas & " IS NULL) OR (" & FaltasFuncionario.Columns.Horas & " = 0)) "
        If (IDCategoriaProfissional <> 0) Then shtmpSQL &= " AND (" & DALPESSOAL.Pessoal.Id_CategoriaColumn.QualifiedName & " = @IDCategoriaProfissional) "
        If (PKEscola <> 0) Then shtmpSQL &= " AND (" & DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & " = @PKEscola) "
        shtmpSQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " "
        Dim dtDatasFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Date)("DataInicio", dDataInicioAnoCivil),
                                               SQL.Parameter(Of Date)("DataFim", dDataFimAnoCivil), SQL.Parameter(Of Integer)("IDCategoriaProfissional", IDCategoriaProfissional), SQL.Parameter(Of Integer)("PKEscola", PKEscola))

        Dim lDatas As List(Of Date) = dtDatasFaltas.Distinct(Of Date)("Data_Falta").ToList()
        Dim lTodasDatas As List(Of Date) = lDatas.Clone()

        Dim dtFeriasMarcadas As New DataTable()
        If (IncluirPedidosFerias) Then
            shtmpSQL = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "MONTH(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Mes",
                                 "DAY(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Dia", ComunicacaoFalta.MeioDiaColumn.QualifiedName, ComunicacaoFalta.HorasColumn.QualifiedName).
                From(ComunicacaoFalta.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn).BuildSqlStatement()
            ' Requests must also have no half-day and no hours, so only full-day requests get a P
            ' cell.
            shtmpSQL &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'N') AND (" & ComunicacaoFalta.IDFaltaColumn.QualifiedName & " IN " & sIdsFaltas & ") AND (" &
                ComunicacaoFalta.MeioDiaColumn.QualifiedName & " = 0) AND ((" &
                ComunicacaoFalta.HorasColumn.QualifiedName & " IS NULL) OR (" & ComunicacaoFalta.HorasColumn.QualifiedName & " = 0)) "
            shtmpSQL &= "AND (" & ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " = 'Pedido de Férias') "
            ' Both sides of the test read the start year, so the year-equality filter is used only
            ' when AnoCivil is 1900; otherwise the BETWEEN on the two dates applies.
            If dDataInicioAnoCivil.Year = 1900 OrElse dDataInicioAnoCivil.Year = 1900 Then
                shtmpSQL &= "AND (YEAR(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") = @AnoCivil) "
            Else
                shtmpSQL &= "AND (" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & " BETWEEN @DataInicio AND @DataFim) "
            End If
            If (IDCategoriaProfissional <> 0) Then shtmpSQL &= "AND (" & DALPESSOAL.Pessoal.Columns.Id_Categoria & " = @IDCategoriaProfissional) "
            If (PKEscola <> 0) Then shtmpSQL &= " AND (" & DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & " = @PKEscola) "
            shtmpSQL &= "ORDER BY " & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & " "
            ' AnoCivil is passed whichever branch was chosen, so both variants of the text find
            ' their parameters.
            dtFeriasMarcadas = SQL.Q([Shared].BdItem.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("AnoCivil", AnoCivil),
                                     SQL.Parameter(Of Date)("DataInicio", dDataInicioAnoCivil.Date), SQL.Parameter(Of Date)("DataFim", dDataFimAnoCivil.Date),
                                     SQL.Parameter(Of Integer)("IDCategoriaProfissional", IDCategoriaProfissional), SQL.Parameter(Of Integer)("PKEscola", PKEscola))
            For Each dr As DataRow In dtFeriasMarcadas.Rows
                Dim dDiaTModificar As Date = dr.Try(Of Date)("DiaFalta", New Date(1900, 1, 1)).Date
                If Not lTodasDatas.Contains(dDiaTModificar) Then
                    lTodasDatas.Add(dDiaTModificar)
                End If
            Next
        End If

        lTodasDatas.Sort()

        Dim dt As New DataTable()
        dt.Columns.Add("Nome Funcionário", GetType(String))
        dt.Columns.Add("Categoria Profissional", GetType(String))
        For i As Integer = 0 To lTodasDatas.Count - 1
            Dim sDia As String = If(lTodasDatas(i).Day < 10, "0", "") & CStr(lTodasDatas(i).Day)
            Dim sMes As String = If(lTodasDatas(i).Month < 10, "0", "") & CStr(lTodasDatas(i).Month)
            dt.Columns.Add(sDia & "-" & sMes & "-" & CStr(lTodasDatas(i).Year), GetType(String))
        Next
        dt.Columns.Add("Dias Direito", GetType(Integer))
        dt.Columns.Add("Dias Acumulados", GetType(Integer))
        dt.Columns.Add("Dias Marcados", GetType(Integer))
        If IncluirPedidosFerias Then
            dt.Columns.Add("Dias Pedidos", GetType(Integer))
        End If
        dt.Columns.Add("Dias Por Marcar", GetType(Integer))

        dt.AcceptChanges()

        Dim dtFerias As DataSet = DB.Select([Aggregate].GroupBy(DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.Id_CategoriaColumn, "IDCategoria"),
                             [Aggregate].GroupBy(DALPESSOAL.Pessoal.NomeColumn, "Nome"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.EscolaColumn, "EscolaExerce"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.NumprocColumn, "Processo"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.DocenteColumn, "Docente"), [Aggregate].Sum(PessoalTempoServico.FeriasConcedidasColumn, "FeriasConcedidas"),
                             [Aggregate].GroupBy(CategoriaProfissional.CategoriaColumn, "NomeCategoria"), [Aggregate].GroupBy(DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn, "DataCessacao"),
                             [Aggregate].GroupBy(DALPESSOAL.Pessoal.DocenteColumn, "Docente"), [Aggregate].Sum(PessoalTempoServico.HorarioFonteFinanc111Column, "FF111"),
                             [Aggregate].Sum(PessoalTempoServico.HorarioFonteFinanc123Column, "FF123"), [Aggregate].Sum(PessoalTempoServico.HorarioFonteFinanc242Column, "FF242")).
            From(PessoalTempoServico.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn).LeftOuterJoin(CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).
            Where(PessoalTempoServico.Columns.AnoDescricao).IsEqualTo(sTextoAnoCivil).And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()

        Dim lPessoalEscola As List(Of Integer) = dtFerias.Tables(0).Distinct("PK_Pessoal").ToList()
        If lPessoalEscola.Count() = 0 Then lPessoalEscola.Add(-1)

        ' PrintMapa086 receives 1 Jan 1900 for both date arguments and an empty string. The table
        ' at index 1 of its result is read below by employee name.
        Dim lTabFeriasMocambique As List(Of DataTable) = New ImpressoesService().PrintMapa086(AnoCivil, IDCategoriaProfissional, PKEscola, lPessoalEscola, False,
                                                                                              Mocambique, New Date(1900, 1, 1), New Date(1900, 1, 1), "", IncluirPedidosFerias)

        ' The aggregate query has no Docente filter, so teaching staff are dropped here in memory.
        For Each drPessoal As DataRow In dtFerias.Tables(0).[Select]("Docente = 'N'")
            Dim dHorario111 As Double = drPessoal.Try(Of Double)("FF111", 0)
            Dim dHorario123 As Double = drPessoal.Try(Of Double)("FF123", 0)
            Dim dhorario242 As Double = drPessoal.Try(Of Double)("FF242", 0)

            Dim iIdCategoriaProfissional As Integer = drPessoal.Try("IDCategoria", 0)
            Dim iEscolaExerce As Integer = drPessoal.Try("EscolaExerce", 0)

            If ((IDCategoriaProfissional <> 0) And (iIdCategoriaProfissional <> IDCategoriaProfissional)) Then Continue For
            If ((PKEscola <> 0) And (PKEscola <> iEscolaExerce)) Then Continue For
            If (dHorario111 = 0 And dhorario242 = 0 And dHorario123 <> 0) Then Continue For
            Dim sDataCessacao As String = drPessoal.Try(Of String)("DataCessacao", "")
            If (Not Trim(sDataCessacao) = "") Then
                ' Staff with a cessation date are kept only when it falls after 31 December of
                ' AnoCivil.
                If (Not GLOBAL_.UtilService.CDateMinha(sDataCessacao).Date > New Date(AnoCivil, 12, 31).Date) Then Continue For
            End If

            Dim nFeriasMarcadas As Integer = 0
            Dim nPossivelMarcarPedidosFerias As Integer = 0
            Dim lDataFeriasMarcadas As List(Of Date) = New List(Of Date)
            Dim lDataPedidosFeriasMarcadas As List(Of Date) = New List(Of Date)
            Dim nDiasDireitoAcumulado As Integer = 0
            Dim nDiasDireitoTotal As Integer = 0
            Dim nDiasDireitoMarcado As Integer = 0
            Dim nDiasDireitoNaoMarcado As Integer = 0

            Dim sNomeCategoria As String = drPessoal.Try(Of String)("NomeCategoria", "")
            ' Figures come from the second table of PrintMapa086, matched by exact name. When no
            ' row matches, all four values stay 0.
            If (lTabFeriasMocambique.Count > 1) Then
                Dim dtCategorias As DataTable = lTabFeriasMocambique(1)
                ' Single quotes in the name are doubled so the DataTable filter expression stays a
                ' valid string literal.
                Dim drSelect As DataRow() = dtCategorias.Select("Nome = '" & drPessoal.Try(Of String)("Nome", "").Replace("'", "''") & "'")
                If Not drSelect Is Nothing AndAlso drSelect.Count > 0 Then
                    nDiasDireitoAcumulado = drSelect(0).Try("Direito", 0)
                    nDiasDireitoTotal = drSelect(0).Try("NUMPROC", 0)
                    nDiasDireitoMarcado = drSelect(0).Try("Total", 0)
                    nDiasDireitoNaoMarcado = drSelect(0).Try("Falta", 0)
                End If
            End If

            ' When the report gave no entitlement, the granted days summed from
            ' PessoalTempoServico are used instead.
            If nDiasDireitoAcumulado = 0 Then
                nDiasDireitoAcumulado = drPessoal.Try("FeriasConcedidas", 0)
            End If

            For Each dr As DataRow In dtDatasFaltas.[Select]("PK_Pessoal = " & CInt(drPessoal("PK_Pessoal")))
                lDataFeriasMarcadas.Add(dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date)
            Next
            If IncluirPedidosFerias Then
                For Each dr As DataRow In dtFeriasMarcadas.[Select]("PK_Pessoal = " & CInt(drPessoal("PK_Pessoal")))
                    lDataPedidosFeriasMarcadas.Add(dr.Try(Of Date)("DiaFalta", New Date(1900, 1, 1)).Date)
                Next
            End If

            Dim ltLinha As New List(Of String)
            ltLinha.Add(drPessoal("Nome"))
            ltLinha.Add(sNomeCategoria)

            For i As Integer = 0 To lTodasDatas.Count - 1
                If (lDataFeriasMarcadas.Contains(lTodasDatas(i).Date)) Then
                    ltLinha.Add("X")
                    nFeriasMarcadas += 1
                ElseIf lDataPedidosFeriasMarcadas.Contains(lTodasDatas(i).Date) Then
                    ltLinha.Add("P")
                    nPossivelMarcarPedidosFerias += 1
                Else
                    ltLinha.Add("")
                End If
            Next

            If SoNaoDocentesComFaltas Then
                If nFeriasMarcadas = 0 AndAlso nPossivelMarcarPedidosFerias = 0 Then
                    Continue For
                End If
            End If

            ' Values are placed by position into Direito, Acumulados, Marcados, optional Pedidos
            ' and Por Marcar, so changing either the column order or this order misaligns the map.
            ltLinha.Add(nDiasDireitoAcumulado)
            ltLinha.Add(nDiasDireitoTotal)
            ltLinha.Add(nDiasDireitoMarcado)
            If IncluirPedidosFerias Then
                ltLinha.Add(nPossivelMarcarPedidosFerias)
            End If
            ltLinha.Add(nDiasDireitoNaoMarcado)
            dt.Rows.Add(ltLinha.ToArray())
            dt.AcceptChanges()
        Next

        If dt.Rows.Count = 0 Then Return Nothing

        Return dt
    End Function
#End Region

#Region "Faltas apagadas"
    ''' <summary>
    ''' Lists deleted absences of one employee with a DataFalta in the range, newest first. Each
    ''' entry carries the type description, the absence date, the value of the Funcionario column
    ''' and the deletion time.
    ''' </summary>
    Public Function GetFaltasApagadas(ByVal FKPessoal As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of DTOPessoalFaltas)
        Dim LDTO As New List(Of DTOPessoalFaltas)

        Dim util As New GLOBAL_.UtilService

        Dim shtmpSQL As String = "SELECT " & FaltasApagada.DataFaltaColumn.QualifiedName & ", " & Falta.DescrColumn.QualifiedName & ", " &
            FaltasApagada.FuncionarioColumn.QualifiedName & ", " & FaltasApagada.DataApagadaColumn.QualifiedName & " "
        shtmpSQL &= "FROM " & Tables.FaltasApagada & " INNER JOIN "
        shtmpSQL &= Tables.Falta & " ON " & FaltasApagada.IDFaltaColumn.QualifiedName & " = " & Falta.Pk_FaltaColumn.QualifiedName & " "
        shtmpSQL &= "WHERE (" & FaltasApagada.Fk_FuncionarioColumn.QualifiedName & " = @FKPessoal) AND (" & util.SQLIsBetweenParam(FaltasApagada.DataFaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") "
        shtmpSQL &= "ORDER BY " & FaltasApagada.DataFaltaColumn.QualifiedName & " DESC "
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))
        For Each dr As DataRow In dt.Rows
            ' A null absence date shows as 01-01-1900, and a null deletion time as that date at
            ' midnight, in the DTO's text format.
            LDTO.Add(New DTOPessoalFaltas(0, dr.Try(Of String)("Descr", ""), dr.Try(Of Date)("DataFalta", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, dr.Try(Of String)("Funcionario", ""),
                                          dr.Try(Of Date)("DataApagada", New Date(1900, 1, 1, 0, 0, 0)).To_ddmmyyyyhhmmss))
        Next

        Return LDTO
    End Function
#End Region

#Region "DTOComunicacaoFaltas"
    ''' <summary>
    ''' A PK of 0 yields a blank communication for FKPessoal dated today; any other PK loads the
    ''' stored communication through FaltasService.
    ''' </summary>
    Public Function GetComunicacaoFalta(ByVal PKComunicacaoFalta As Integer, ByVal FKPessoal As Integer) As DTOComunicacaoFaltas

        If (PKComunicacaoFalta = 0) Then
            'FKPessoal, FuncIntroduziu, TipoFalta, MotivoFalta, DiaFalta, NumDias, Tempos, SegFaltaDia, Horas, MeioDia, PedidoChegouDE, PlanoAulasEntregue,
            'IDFalta, CedulaMedico, Convencao, NumConvencao, Autorizacao, Despacho, DataDespacho, PedidoEntregueDE, FaltaMarcadaSecretaria
            Dim dtoTempos As New DTOComunicacaoFaltasTempos(0, 0, False, False, False, False, False, False, False)
            ' Arguments follow the DTOComunicacaoFaltas constructor order; the day of absence is
            ' today in text form and the last argument is today's date value.
            Dim dtoComunicacao As New DTOComunicacaoFaltas(
                0,
                FKPessoal,
                "",
                "",
                Date.Now.To_ddmmyyyy_ZeroPadded,
                0,
                0,
                dtoTempos,
                False,
                0,
                False,
                "",
                False,
                0,
                "",
                0,
                "",
                "",
                "",
                "",
                "",
                False,
                0,
                0,
                "",
                "",
                "",
                "",
                Date.Now.Date)
            Return dtoComunicacao
        End If

        Dim fserv As New FaltasService
        Return fserv.LeDadosComunicacaoFaltas(PKComunicacaoFalta)
    End Function
    ''' <summary>
    ''' Fills a communication DTO from a recorded absence and its registration group: earliest date,
    ''' number of days, partial-day fields, authorization "A" and employee. Does nothing when the id
    ''' is 0 or no record is found.
    ''' </summary>
    Public Sub SetComunicacaoFaltaPeloRegistoFalta(ByVal DTOComunicacao As DTOComunicacaoFaltas, ByVal FKRegistoFaltaFuncionario As Integer)
        If (FKRegistoFaltaFuncionario = 0) Then Return
        Dim tabFaltas As New FaltasFuncionario(FKRegistoFaltaFuncionario)
        If tabFaltas.IsNew Then Return

        ' The dictionary holds the record itself plus every record sharing its GrupoRegistoFalta,
        ' keyed by PK with the absence date.
        Dim dic As Dictionary(Of Integer, Date) = GetFaltasParaRegistosComunicacao(tabFaltas)

        'Campos da comunicação de faltas
        DTOComunicacao.Dia_Falta = dic.Values.Min.To_ddmmyyyy_ZeroPadded
        ' The day count is the number of records in the group, before the partial-day rule below
        ' can reset it to 0.
        DTOComunicacao.NumDias_Falta = dic.Count
        DTOComunicacao.Meio_Dia = tabFaltas.MeioDia
        DTOComunicacao.Horas_Falta = tabFaltas.Horas
        DTOComunicacao.Tempos_Falta = tabFaltas.Tempo
        DTOComunicacao.Autorizacao_Falta = "A"
        DTOComunicacao.FK_Funcionario = tabFaltas.Id_Funcionario
        ' The day count is kept only for a full day: no half-day, no hours, no tempos. Example: a
        ' 3-record group with 2 hours on the source record sets NumDias_Falta to 0. Only the
        ' source record's partial fields are tested.
        If (Not (tabFaltas.MeioDia = False AndAlso tabFaltas.Horas <= 0) OrElse tabFaltas.Tempo > 0) Then
            DTOComunicacao.NumDias_Falta = 0
        End If
    End Sub
    ''' <summary>
    ''' Links every record of the absence's registration group to the given communication and saves
    ''' each with the user/IP log text. Records already linked to a communication are left as they
    ''' are.
    ''' </summary>
    Public Sub SetFkComunicacaoFaltaNoRegistoFalta(ByVal FKComunicacaoFalta As Integer, ByVal FKRegistoFaltaFuncionario As Integer, ByVal LogUtilizadorIP As String)
        Dim tabFaltas As New FaltasFuncionario(FKRegistoFaltaFuncionario)
        If tabFaltas.IsNew Then Return

        ' Each record is reloaded by PK so its current link is tested and only that column is
        ' changed before saving.
        For Each iPrimKeyRegFalta As Integer In GetFaltasParaRegistosComunicacao(tabFaltas).Keys
            Dim tab As New FaltasFuncionario(iPrimKeyRegFalta)
            If tab.Fk_ComunicacaoFaltaHasValue AndAlso tab.Fk_ComunicacaoFalta > 0 Then
                Continue For 'se ja tiver comunicação de falta associada não interfere
            End If

            tab.Fk_ComunicacaoFalta = FKComunicacaoFalta
            tab.Save(LogUtilizadorIP)
        Next
    End Sub
    ''' <summary>
    ''' Returns the absence record and every record in its GrupoRegistoFalta, keyed by PK. An
    ''' ungrouped record, or a group of 0, gives a one-entry dictionary.
    ''' </summary>
    Private Function GetFaltasParaRegistosComunicacao(ByVal TabFaltaFunc As FaltasFuncionario) As Dictionary(Of Integer, Date)
        Dim dic As New Dictionary(Of Integer, Date)

        ' The source record goes in first; since the group query returns it again, the ContainsKey
        ' test below prevents the duplicate-key exception from Dictionary.Add.
        dic.Add(TabFaltaFunc.Pk_FaltaFuncionario, TabFaltaFunc.Data_Falta)
        If TabFaltaFunc.GrupoRegistoFaltaHasValue AndAlso TabFaltaFunc.GrupoRegistoFalta > 0 Then
            Dim sGroup As String = "SELECT " & FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & "," & FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
            sGroup &= "FROM " & Tables.FaltasFuncionario & " "
            sGroup &= "WHERE (" & FaltasFuncionario.GrupoRegistoFaltaColumn.QualifiedName & " = @GrupoRegistoFalta) "
            Dim dt As DataTable = SQL.Q([Shared].BdItem.Pessoal, sGroup, SQL.Parameter(Of Integer)("GrupoRegistoFalta", TabFaltaFunc.GrupoRegistoFalta))
            For Each dr As DataRow In dt.Rows
                Dim iPk As Integer = dr.Try("Pk_FaltaFuncionario", 0)
                If dic.ContainsKey(iPk) Then Continue For
                dic.Add(iPk, dr.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date)
            Next
        End If

        Return dic
    End Function
#End Region

#Region "Anexo justificação falta da comunicação"
    ''' <remarks>
    ''' PK, Nome, Descricao, Documento
    ''' PK(int), null(string), null(string), null(byte[])
    ''' </remarks>
    Public Function GetAnexoJustificacaoFalta_Comunicacao(ByVal FKcomunicacaoFalta As Integer) As DTOAnexoFalta
        ' The default DTO with PK 0 and empty texts is returned both for an id of 0 and when no
        ' attachment row exists.
        Dim dto As New DTOAnexoFalta(0, "", "", Nothing, Nothing, Nothing, Nothing)
        If FKcomunicacaoFalta = 0 Then
            Return dto
        End If

        ' Only the first matching attachment row is read; further attachments for the same
        ' communication are ignored by this overload.
        Dim ds As DataSet = DALIMAGENS.DB.Select().From(DALIMAGENS.JustificacaoFaltas_Pessoal.Schema).
                                Where(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_ComunicacaoFalta).IsEqualTo(FKcomunicacaoFalta).ExecuteDataSet()
        If (ds.Tables(0).Rows.Count > 0) Then
            ''Nome, Descricao, null
            ''nome(string), descricao(string), null(byte[])
            dto._PKAnexo = ds.Tables(0).Rows(0).Try("PK_JustificacaoFaltaPessoal", 0)
            dto._NomeAnexo = ds.Tables(0).Rows(0).Try(Of String)("NomeFicheiro", "")
            dto._DescricaoAnexo = ds.Tables(0).Rows(0).Try(Of String)("DescricaoFicheiro", "")
            ' A database null document leaves the DTO's byte array as Nothing; any other value is
            ' cast to Byte().
            If Not ds.Tables(0).Rows(0).Item("Documento") Is DBNull.Value Then
                dto._Anexo = CType(ds.Tables(0).Rows(0).Item("Documento"), Byte())
            Else
                dto._Anexo = Nothing
            End If
        End If

        Return dto
    End Function
    ''' <summary>
    ''' Returns the communication ids from the list that have an attachment, either directly through
    ''' Fk_ComunicacaoFalta or through their communication group. An empty input returns an empty
    ''' list without querying.
    ''' </summary>
    Public Function GetAnexoJustificacaoFalta_Comunicacao(ByVal LFKcomunicacaoFalta As List(Of Integer)) As List(Of Integer)
        Dim dto As New List(Of Integer)
        If LFKcomunicacaoFalta.Count() = 0 Then
            Return dto
        End If

        ' Direct attachments: rows whose Fk_ComunicacaoFalta is one of the given ids and is
        ' greater than 0.
        Dim dt As DataTable = DALIMAGENS.DB.Select(DALIMAGENS.JustificacaoFaltas_Pessoal.Fk_ComunicacaoFaltaColumn.QualifiedName).From(DALIMAGENS.JustificacaoFaltas_Pessoal.Schema).
                                Where(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_ComunicacaoFalta).In(LFKcomunicacaoFalta).
                                And(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_ComunicacaoFalta).IsGreaterThan(0).ExecuteDataSet().Tables(0)
        If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
            Dim anexosIndependentes = dt.ColumnAsList("Fk_ComunicacaoFalta")
            dto.AddRange(anexosIndependentes)
        End If

        'Reportados a um grupo
        Dim dtGroup As DataTable = DALIMAGENS.DB.Select(DALIMAGENS.JustificacaoFaltas_Pessoal.GrupoComunicacaoColumn.QualifiedName).From(DALIMAGENS.JustificacaoFaltas_Pessoal.Schema).
                                        Where(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.GrupoComunicacao).IsGreaterThan(0).ExecuteDataSet().Tables(0)
        ' When no attachment carries a group, only the direct matches are returned.
        If (dtGroup Is Nothing OrElse dtGroup.Rows.Count = 0) Then
            Return dto
        End If
        ' The groups come from every grouped attachment in the table, not just the given ids; the
        ' next query narrows them to communications that are both in the input list and in one of
        ' those groups.
        Dim llGroups = dtGroup.ColumnAsList("GrupoComunicacao")
        If llGroups.Any() Then
            Dim ds As DataSet = DB.Select(ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas).From(ComunicacaoFalta.Schema).
                                    Where(ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas).In(LFKcomunicacaoFalta).
                                    And(ComunicacaoFalta.Columns.GrupoComunicacao).In(llGroups).ExecuteDataSet()
            dto.AddRange(ds.Tables(0).ColumnAsList("Pk_ComunicacaoFaltas"))
        End If

        ' A communication matched both directly and by group appears once in the result.
        Return dto.Distinct().ToList()
    End Function
    ''' <param name="FKComunicacaoFalta">
    ''' Preencher campo FK_ComunicacaoFalta
    ''' </param>
    Public Sub SaveAnexoJustificacaoFalta_Comunicacao(ByVal DTO As DTOAnexoFalta, ByVal FKComunicacaoFalta As Integer, grupoComunicacao As Integer?, ByVal UtilizadorLOG As String)
        ' Saves an attachment linked to a communication and optionally its group. Nothing is
        ' written when FKComunicacaoFalta is 0.
        If FKComunicacaoFalta = 0 Then
            Return
        End If

        ''PK, FK_JustificacaoFalta(opcional), FK_ComunicacaoFalta(obrigat)
        ''NomeAnexo, DescricaoAnexo, Anexo
        'PK, null, FK_ComunicacaoFalta
        'nome, descricao, anexos
        Dim tab As New DALIMAGENS.JustificacaoFaltas_Pessoal(DTO._PKAnexo)
        ' The justification link is set to 0, so this attachment is tied to the communication
        ' only.
        tab.Fk_JustificacaoFalta = 0
        tab.Fk_ComunicacaoFalta = FKComunicacaoFalta
        ' A null group clears the column through the HasValue flag instead of storing 0.
        If grupoComunicacao IsNot Nothing Then
            tab.GrupoComunicacao = grupoComunicacao.Value
        Else
            tab.GrupoComunicacaoHasValue = False
        End If
        tab.NomeFicheiro = DTO._NomeAnexo
        tab.DescricaoFicheiro = DTO._DescricaoAnexo
        tab.Documento = DTO._Anexo
        tab.Save(UtilizadorLOG)
    End Sub
    ''' <summary>
    ''' Logs and then deletes one attachment by PK. A PK of 0 does nothing, so blank DTOs from the
    ''' read methods are harmless to pass.
    ''' </summary>
    Public Sub DeleteAnexoJustificacaoFalta_Comunicacao(ByVal dto As DTOAnexoFalta, ByVal UtilizadorLOG As String)
        If dto._PKAnexo = 0 Then
            Return
        End If

        Dim tabPes As New TabelasGeraisService()
        ' The log entry is written before the delete and records the PK and file name.
        tabPes.SaveRegistoLOG(Date.Now.Year, "APAGOU ANEXO JUSTIFICACAO FALTA (COMUNICACAO)", "Apagou o Anexo PK:" & CStr(dto._PKAnexo) & " Nome:" & dto._NomeAnexo & "", Nothing, UtilizadorLOG)
        DALIMAGENS.JustificacaoFaltas_Pessoal.Delete(dto._PKAnexo)
    End Sub
#End Region

#Region "Anexos das faltas"
    ''' <summary>
    ''' Returns the ids of communications in the given group that have their own attachment;
    ''' group-level attachments with Fk_ComunicacaoFalta 0 are excluded. A group of 0 returns an
    ''' empty list.
    ''' </summary>
    Public Function GetAnexoJustificacaoFalta_GrupoComunicacao(grupoComunicacao As Integer) As List(Of Integer)
        Dim lst = New List(Of Integer)
        If grupoComunicacao = 0 Then
            Return lst
        End If

        Dim ds As DataSet = DALIMAGENS.DB.Select(DALIMAGENS.JustificacaoFaltas_Pessoal.Fk_ComunicacaoFaltaColumn.QualifiedName).From(DALIMAGENS.JustificacaoFaltas_Pessoal.Schema).
                                Where(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.GrupoComunicacao).IsEqualTo(grupoComunicacao).
                                And(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_ComunicacaoFalta).IsGreaterThan(0).ExecuteDataSet()
        lst = ds.Tables(0).ColumnAsList("Fk_ComunicacaoFalta")

        Return lst
    End Function
#End Region

#Region "Anexo justificação falta do grupo de comunicação em pedidos de férias"
    ''' <remarks>
    ''' PK, PKComunicacaoFalta(Em pedido de férias null), Nome, Descricao, Documento
    ''' PK(int), null(int), null(string), null(string), null(byte[])
    ''' </remarks>
    Public Function GetAnexoDto_GrupoComunicacaoPedidoFerias(grupoComunicacao As Integer) As DTOAnexoFalta
        ' The DTO is pre-filled with the group, so even when nothing is found the caller gets back
        ' the group it asked for.
        Dim dto As New DTOAnexoFalta(0, "", "", Nothing, Nothing, grupoComunicacao, Nothing)
        If grupoComunicacao = 0 Then
            Return dto
        End If

        ' Group-level attachments are those with the group set and Fk_ComunicacaoFalta equal to 0,
        ' which is the shape written by SaveAnexoJustificacaoFalta_GrupoComunicacao.
        Dim ds As DataSet = DALIMAGENS.DB.Select().From(DALIMAGENS.JustificacaoFaltas_Pessoal.Schema).
                                Where(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.GrupoComunicacao).IsEqualTo(grupoComunicacao).
                                And(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_ComunicacaoFalta).IsEqualTo(0).ExecuteDataSet()
        If (ds.Tables(0).Rows.Count > 0) Then
            ''Nome, Descricao, null
            ''nome(string), descricao(string), null(byte[])
            dto._PKAnexo = ds.Tables(0).Rows(0).Try("PK_JustificacaoFaltaPessoal", 0)
            dto._NomeAnexo = ds.Tables(0).Rows(0).Try(Of String)("NomeFicheiro", "")
            dto._DescricaoAnexo = ds.Tables(0).Rows(0).Try(Of String)("DescricaoFicheiro", "")
            If Not ds.Tables(0).Rows(0).Item("Documento") Is DBNull.Value Then
                dto._Anexo = CType(ds.Tables(0).Rows(0).Item("Documento"), Byte())
            End If
        End If

        Return dto
    End Function
    ''' <param name="GrupoComunicacao">
    ''' Preencher campo Grupo
    ''' </param>
    Public Sub SaveAnexoJustificacaoFalta_GrupoComunicacao(ByVal DTO As DTOAnexoFalta, ByVal GrupoComunicacao As Integer, ByVal UtilizadorLOG As String)
        ' Writes an attachment for a whole communication group. Both the justification and the
        ' communication links are set to 0, which is what GetAnexoDto_GrupoComunicacaoPedidoFerias
        ' looks for. A group of 0 writes nothing.
        If GrupoComunicacao = 0 Then
            Return
        End If

        ''PK, FK_JustificacaoFalta(opcional), FK_ComunicacaoFalta(obrigat), GrupoComunicacao
        ''NomeAnexo, DescricaoAnexo, Anexo
        'PK, null, FK_ComunicacaoFalta, grupoComunicacao
        'nome, descricao, anexos
        Dim tab As New DALIMAGENS.JustificacaoFaltas_Pessoal(DTO._PKAnexo)
        tab.Fk_JustificacaoFalta = 0
        tab.Fk_ComunicacaoFalta = 0
        tab.GrupoComunicacao = GrupoComunicacao
        tab.NomeFicheiro = DTO._NomeAnexo
        tab.DescricaoFicheiro = DTO._DescricaoAnexo
        tab.Documento = DTO._Anexo
        tab.Save(UtilizadorLOG)
    End Sub
    Public Sub DeleteAnexoJustificacaoFalta_GrupoComunicacao(ByVal dto As DTOAnexoFalta, ByVal UtilizadorLOG As String)
        If dto._PKAnexo = 0 Then
            Return
        End If

        Dim tabPes As New TabelasGeraisService()
        tabPes.SaveRegistoLOG(Date.Now.Year, "APAGOU ANEXO JUSTIFICACAO FALTA (GRUPO COMUNICACAO)", "Apagou o Anexo PK:" & CStr(dto._PKAnexo) & " Nome:" & dto._NomeAnexo & "", Nothing, UtilizadorLOG)
        DALIMAGENS.JustificacaoFaltas_Pessoal.Delete(dto._PKAnexo)
    End Sub
    Public Sub DeleteAnexoJustificacaoFalta_GrupoComunicacao(ByVal grupoComunicacao As Integer, ByVal UtilizadorLOG As String)
        If grupoComunicacao = 0 Then
            Return
        End If

        ' Loads one attachment row by group column and delegates to the DTO overload, which logs
        ' and deletes it or returns without deleting when the loaded PK is 0.
        Dim tab As New DALIMAGENS.JustificacaoFaltas_Pessoal(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.GrupoComunicacao, grupoComunicacao)
        Dim dto As New DTOAnexoFalta(tab.Pk_JustificacaoFaltaPessoal, tab.NomeFicheiro, tab.DescricaoFicheiro, tab.Documento, Nothing, grupoComunicacao, Nothing)
        DeleteAnexoJustificacaoFalta_GrupoComunicacao(dto, UtilizadorLOG)
    End Sub
#End Region

#Region "Comunicação de faltas para / por"
    ''' <summary>
    ''' Lists absence communications dated in the range, newest first and then by name, each with
    ''' process number, name and docente flag. ParaDespacho selects authorized ones awaiting
    ''' dispatch; otherwise pending ones for staff whose responsible is FKPessoalGestor.
    ''' </summary>
    Public Function GetComunicacoesFaltasPara_(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal ParaDespacho As Boolean, ByVal FKPessoalGestor As Integer) As List(Of Tuple(Of Integer, String, String, DTOComunicacaoFaltas))
        '1) Num Processo do funcionario
        '2) Nome do Funcionário
        '3) Docente
        '4) O DTOComunicacaFaltas da linha em causa
        Dim LDTO As New List(Of Tuple(Of Integer, String, String, DTOComunicacaoFaltas))

        Dim util As New GLOBAL_.UtilService

        ' All communication columns are selected together with three employee columns; the loop
        ' reads them by name.
        Dim sComando As String = "SELECT " & Tables.ComunicacaoFalta & ".*, " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        sComando &= "FROM " & Tables.ComunicacaoFalta & " INNER JOIN "
        sComando &= Tables.Pessoal & " ON " & ComunicacaoFalta.Fk_FuncionarioColumn.QualifiedName & " =  " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        sComando &= "WHERE (" & util.SQLIsBetweenParam(ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") "
        If (ParaDespacho) Then
            ' For dispatch: authorization 'A' and dispatch 'P' or 'R'.
            sComando &= "AND (" & ComunicacaoFalta.AutorizacaoColumn.QualifiedName & " = 'A') AND (" & ComunicacaoFalta.DespachoColumn.QualifiedName & " IN ('P', 'R')) "
        Else
            ' For the manager: authorization 'P' and dispatch not 'A' or 'I', limited to staff
            ' whose responsible is the given manager.
            sComando &= "AND (" & ComunicacaoFalta.AutorizacaoColumn.QualifiedName & " = 'P') AND (" & ComunicacaoFalta.DespachoColumn.QualifiedName & " NOT IN ('A', 'I')) "
            sComando &= "AND (" & DALPESSOAL.Pessoal.Id_FuncResponsavelColumn.QualifiedName & " = @FKPessoalGestor) "
        End If
        sComando &= "ORDER BY " & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & " DESC, " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " ASC "

        ' FKPessoalGestor is always passed; the dispatch branch does not reference it.
        Dim dt As DataTable = SQL.Q([Shared].BdItem.Pessoal, sComando, SQL.Parameter(Of Date)("DataInicio", DataInicio.Date),
         SQL.Parameter(Of Date)("DataFim", DataFim.Date), SQL.Parameter(Of Integer)("FKPessoalGestor", FKPessoalGestor))

        Dim dtoTempos As New DTOComunicacaoFaltasTempos(0, 0, False, False, False, False, False, False, False)
        For Each dr As DataRow In dt.Rows
            Dim sDataDespacho As String = ""
            ' A year of 1900 means no dispatch date, so the DTO gets an empty string instead of
            ' 01-01-1900.
            If (dr.Try(Of Date)("DataDespacho", New Date(1900, 1, 1)).Year <> 1900) Then
                sDataDespacho = dr.Try(Of Date)("DataDespacho", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            End If

            ' Arguments follow the DTOComunicacaoFaltas constructor order; the day of absence is
            ' passed both as text and, last, as a date value.
            Dim dtoCom As New DTOComunicacaoFaltas(dr.Try("Pk_ComunicacaoFaltas", 0), dr.Try("Fk_Funcionario", 0), dr.Try(Of String)("TipoFalta", ""),
                                                   dr.Try(Of String)("MotivoFalta", ""), dr.Try(Of Date)("DiaFalta", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, dr.Try("NumDias", 0),
                                                   dr.Try("Tempos", 0), dtoTempos, dr.Try(Of Boolean)("SegFaltaDia", False), dr.Try("Horas", 0),
                                                   dr.Try(Of Boolean)("MeioDia", False), dr.Try(Of String)("HoraDisciplina", ""), dr.Try(Of Boolean)("EntregouPlano", False),
                                                   dr.Try("IDFalta", 0), dr.Try(Of String)("CedulaMedico", ""), dr.Try("Convencao", 0), dr.Try(Of String)("NumConvencao", ""),
                                                   dr.Try(Of String)("Autorizacao", ""), dr.Try(Of String)("Despacho", ""), sDataDespacho, dr.Try(Of String)("Observacoes", ""),
                                                   dr.Try(Of Boolean)("FaltaMarcadaSecretaria", False), dr.Try("Fk_ClassificacaoFalta", 0), dr.Try("Fk_DocenteRecebeuPlano", 0),
                                                   "", dr.Try(Of String)("CSaudeCodigo", ""), dr.Try(Of String)("CSaudeDescricao", ""), dr.Try(Of String)("ObservacoesAutorizacao", ""),
                                                   dr.Try(Of Date)("DiaFalta", New Date(1900, 1, 1)).Date)
            LDTO.Add(Tuple.Create(dr.Try("NumProc", 0), dr.Try(Of String)("Nome", ""), dr.Try(Of String)("Docente", ""), dtoCom))
        Next

        Return LDTO
    End Function
#End Region

#Region "Justificações de faltas individuais de grupo de faltas"
    ''' <summary>
    ''' Returns the absence id that holds the justification for the absence's group: the first
    ''' justified record in the group that is not soft-deleted, or the input id when there is none,
    ''' no group, or the id is 0.
    ''' </summary>
    Public Function GetFKFaltaFuncComJustificacaoPeloGrupo(ByVal FKFaltaFuncionario As Integer) As Integer
        If (FKFaltaFuncionario = 0) Then
            Return FKFaltaFuncionario
        End If

        Dim tabFaltaFunc As New FaltasFuncionario(FKFaltaFuncionario)
        If (tabFaltaFunc.GrupoRegistoFaltaHasValue AndAlso tabFaltaFunc.GrupoRegistoFalta > 0) Then
            Dim shtmpSQL As String = "SELECT " & JustificacaoFalta.Fk_FaltaFuncionarioColumn.QualifiedName & " "
            ' The justification table name is written literally here rather than through the
            ' Tables class used elsewhere.
            shtmpSQL &= "FROM JustificacaoFaltas INNER JOIN "
            shtmpSQL &= Tables.FaltasFuncionario & " ON " & JustificacaoFalta.Fk_FaltaFuncionarioColumn.QualifiedName & " = " & FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & " "
            shtmpSQL &= "WHERE (" & FaltasFuncionario.GrupoRegistoFaltaColumn.QualifiedName & " = @GrupoRegistoFalta) AND (" & JustificacaoFalta.DeletedOnColumn.QualifiedName & " IS NULL) "
            Dim dt As DataTable = SQL.Q([Shared].BdItem.Pessoal, shtmpSQL, SQL.Parameter(Of Integer)("GrupoRegistoFalta", tabFaltaFunc.GrupoRegistoFalta))
            ' With no ORDER BY, when several records of the group are justified the id returned is
            ' whichever row the database gives first.
            If (dt.Rows.Count > 0) Then
                Dim iPKFaltaFunc As Integer = dt.Rows(0).Try("Fk_FaltaFuncionario", 0)
                If (iPKFaltaFunc = 0) Then
                    Return FKFaltaFuncionario
                Else
                    'Existe justificação para uma falta do grupo
                    Return iPKFaltaFunc
                End If
            Else
                Return FKFaltaFuncionario
            End If
        Else
            'Não pertence a nenhum grupo
            Return FKFaltaFuncionario
        End If
    End Function
    ''' <summary>
    ''' Returns the Falta rows whose letter is in the list, ordered by description. The letters go
    ''' into the SQL text through BuildIN, so no parameters are used.
    ''' </summary>
    Public Function GetListaFaltasPelaLetra(ByVal LLetras As List(Of String)) As List(Of DTOFaltas)
        Dim dummy As New List(Of DTOFaltas)

        Dim shtmpSQL As String = "SELECT " & Tables.Falta & ".* "
        shtmpSQL &= "FROM " & Tables.Falta & " "
        shtmpSQL &= "WHERE (" & Falta.LetraColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LLetras) & ") "
        shtmpSQL &= "ORDER BY " & Falta.DescrColumn.QualifiedName

        Dim dt As DataTable = SQL.Q([Shared].BdItem.Pessoal, shtmpSQL, SQL.EmptyParam)
        For Each dr As DataRow In dt.Rows
            dummy.Add(New DTOFaltas(dr.Try("PK_Falta", 0), dr.Try(Of String)("Letra", ""), dr.Try(Of String)("Descr", ""), dr.Try("CodME", 0), Nothing))
        Next
        Return dummy
    End Function
    ''' <summary>
    ''' Saves one justification per absence, but only once per registration group: the first absence
    ''' seen from a group gets it and the rest of that group are skipped. Ungrouped absences each
    ''' get their own.
    ''' </summary>
    Public Sub SaveJustificacaoFaltas_VerificaGrupoFaltas(ByVal LFksFaltaFuncionario As List(Of Integer), ByVal DtoJustif As DTOJustificacaoFalta, ByVal LogUtilizadorIP As String)
        Dim LGruposValidados As New List(Of Integer)
        Dim fserv As New FaltasService
        For Each iFKFaltaFuncionario As Integer In LFksFaltaFuncionario
            Dim tabFalta As New FaltasFuncionario(iFKFaltaFuncionario)
            ' The group id is remembered before saving, so a later absence of the same group is
            ' skipped even when it comes right after.
            If (tabFalta.GrupoRegistoFaltaHasValue AndAlso tabFalta.GrupoRegistoFalta > 0) Then
                If (LGruposValidados.Contains(tabFalta.GrupoRegistoFalta)) Then
                    Continue For
                Else
                    LGruposValidados.Add(tabFalta.GrupoRegistoFalta)
                End If
            End If

            ' The same DTO object is reused for every save with only its absence id changed; after
            ' the loop it holds the last id saved.
            DtoJustif._FKFaltaFuncionario = tabFalta.Pk_FaltaFuncionario
            fserv.SaveJustificacaoFalta(DtoJustif, LogUtilizadorIP)
        Next
    End Sub
    ''' <summary>
    ''' Retorna um dictionary(FaltaFuncionario, GrupoFalta)
    ''' </summary>
    Public Function GetFaltas_GrupoFalta(ByVal LFKsFaltasFuncionarios As List(Of Integer)) As Dictionary(Of Integer, Integer)
        ' Maps each absence id to its GrupoRegistoFalta, with ungrouped absences (null or 0) left
        ' out of the dictionary. An empty list returns an empty dictionary without a query.
        Dim dic As New Dictionary(Of Integer, Integer)
        If (LFKsFaltasFuncionarios.Count() = 0) Then Return dic

        Dim sSQL As String = "SELECT " & FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & ", " & FaltasFuncionario.GrupoRegistoFaltaColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.FaltasFuncionario & " "
        ' The ids go into the SQL text through BuildIN; the ISNULL test keeps only grouped
        ' records.
        sSQL &= "WHERE (" & FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LFKsFaltasFuncionarios, "") & ") " &
                    "AND (ISNULL(" & FaltasFuncionario.GrupoRegistoFaltaColumn.QualifiedName & ",0) > 0) "
        Dim dt As DataTable

        dt = SQL.Q([Shared].BdItem.Pessoal, sSQL, SQL.EmptyParam)

        dic = dt.ToDictionary(Of Integer, Integer)("Pk_FaltaFuncionario", "GrupoRegistoFalta")
        Return dic
    End Function

    ''' <summary>
    ''' Records a normal absence for each communication in the list and returns the dates recorded.
    ''' A day is skipped when VerificaPodeGravarFaltaNoDia returns 4.
    ''' </summary>
    Public Function GravaFaltasNormal_PeloGrupoComunicacao(ByVal LDTO As List(Of DTOComunicacaoFaltas), ByVal PKPessoal As Integer, ByVal Docente As Boolean, ByVal LogUtilizadorIP As String, ByVal utilizadorConverteuPedidoEmFalta As String) As List(Of Date)
        Dim LDatas As New List(Of Date)

        Dim fService As New FaltasService

        For Each dtoComunicao As DTOComunicacaoFaltas In LDTO
            Dim iRtn As Integer = fService.VerificaPodeGravarFaltaNoDia(PKPessoal, dtoComunicao._DiaFaltaDate.Date, Docente, dtoComunicao.Tempos_Falta, False, dtoComunicao.Horas_Falta, dtoComunicao.Meio_Dia)
            If iRtn = 4 Then
                Continue For
            End If
            ' The registration group is taken from the communication, so all days of one
            ' communication are saved under the same group.
            Dim iIDGrupoFaltas As Integer = fService.DaGrupoRegsitoFaltasPelaComunicacao(dtoComunicao.PK_ComunicacaoFalta)
            ' The record date passed is today's short date string, and the communication PK links
            ' the new absence back to its communication.
            fService.GravaFaltasNormal(0, PKPessoal, dtoComunicao.Dia_Falta, dtoComunicao.Tempos_Falta, dtoComunicao.FK_Falta, False, dtoComunicao.FK_Convencao,
                                     dtoComunicao.Num_Convencao, dtoComunicao.Cedula_Medico, dtoComunicao.Meio_Dia, dtoComunicao.Horas_Falta,
                                     Date.Now.ToShortDateString(), dtoComunicao.Motivo_Falta, dtoComunicao.PK_ComunicacaoFalta, iIDGrupoFaltas, False,
                                     dtoComunicao._CentroSaudeCodigo, dtoComunicao._CentroSaudeDescricao, LogUtilizadorIP, False, utilizadorConverteuPedidoEmFalta)
            ' Only days actually saved are returned; skipped days are not in the list.
            LDatas.Add(dtoComunicao._DiaFaltaDate.Date)
        Next

        Return LDatas
    End Function
#End Region

    ''' <summary>
    ''' Guarda os anexos. Guarda uma justificação caso isJustificacao a True
    ''' </summary>
    ''' <param name="isJustificacao">Indica se pretende guardar a justificação</param>
    Public Sub SaveAnexoComunicacaoFalta_JustificacaoOuConvocatoria(ByVal dto As DTOJustificacaoFalta, ByVal isJustificacao As Boolean, ByVal utilizadorLOG As String)
        ' Saves the attachments of a justification or summons. When isJustificacao is set, the
        ' justification record is created or updated first and its PK is written back into the
        ' DTO.
        Dim pkJusti As Integer = dto._PKJustificacaoFalta

        If isJustificacao Then
            'Se guardar justificação também cria registro na tabela de justificações
            ''FK_ComunicacaoFalta, Justificacao, justificacaoAceite
            Dim tabJusti As New JustificacaoFalta(pkJusti)

            tabJusti.Fk_FaltaFuncionario = dto._FKFaltaFuncionario
            tabJusti.Justificacao = dto._Justificacao
            tabJusti.JustificacaoAceite = dto._JustificacaoAceite
            ' The acceptance date is set once, on the first save with acceptance, and kept on
            ' later saves.
            If dto._JustificacaoAceite AndAlso Not tabJusti.DataJustificacaoAceiteHasValue Then
                tabJusti.DataJustificacaoAceite = Now.Date
            End If
            If dto.GrupoComunicacao IsNot Nothing Then
                tabJusti.GrupoComunicacao = dto.GrupoComunicacao.Value
            Else
                tabJusti.GrupoComunicacaoHasValue = False
            End If
            tabJusti.Save(utilizadorLOG)
            ' The PK assigned by the save is read back so the attachments below can link to it,
            ' including when the record was new.
            pkJusti = tabJusti.Pk_JustificacaoFalta
            dto._PKJustificacaoFalta = pkJusti
        End If

        'PK, FK_JustificacaoFalta(opcional), FK_ComunicacaoFalta(obrigat)
        'NomeAnexo, DescricaoAnexo, Anexo
        For Each dtoAnexo As DTOAnexoFalta In dto._ListaAnexos
            Dim tab As New DALIMAGENS.JustificacaoFaltas_Pessoal(dtoAnexo._PKAnexo)
            tab.NomeFicheiro = dtoAnexo._NomeAnexo
            tab.DescricaoFicheiro = dtoAnexo._DescricaoAnexo
            tab.Documento = dtoAnexo._Anexo
            ' When isJustificacao is False, pkJusti still holds the DTO's existing justification
            ' PK, so attachments link to that justification if it is nonzero.
            If pkJusti <> 0 Then
                ''Associa à justificação
                tab.Fk_JustificacaoFalta = pkJusti
            Else
                tab.Fk_JustificacaoFaltaHasValue = False
            End If
            ' A null or 0 communication id and a null or 0 group clear the column instead of
            ' storing 0.
            If dtoAnexo._IdComunicacaoFalta.GetValueOrDefault() <> 0 Then
                tab.Fk_ComunicacaoFalta = dtoAnexo._IdComunicacaoFalta.Value
            Else
                tab.Fk_ComunicacaoFaltaHasValue = False
            End If
            If dtoAnexo._GrupoComunicacao.GetValueOrDefault() <> 0 Then
                tab.GrupoComunicacao = dtoAnexo._GrupoComunicacao.Value
            Else
                tab.GrupoComunicacaoHasValue = False
            End If
            tab.Save(utilizadorLOG)
            ' The saved PK and justification link are written back into each attachment DTO, so
            ' the caller's list reflects what was stored.
            dtoAnexo._PKAnexo = tab.Pk_JustificacaoFaltaPessoal
            dtoAnexo._Fk_JustificacaoFalta = If(pkJusti = 0, CType(Nothing, Integer?), pkJusti)
        Next
    End Sub

    ''' <summary>
    ''' Returns the justification for an absence: first one attached directly, otherwise one
    ''' attached to another absence in the same registration group. An id of 0 returns Nothing.
    ''' </summary>
    Public Function GetJustificacaoFaltaPorFKFaltaFuncionario(ByVal pkFaltaFuncionario As Integer) As DTOJustificacaoFalta
        If (pkFaltaFuncionario = 0) Then
            Return Nothing
        End If

        Dim sF As New FaltasService

        Dim dto As DTOJustificacaoFalta = GetJustificacaoFaltaDireta(pkFaltaFuncionario, sF)
        If dto IsNot Nothing Then
            Return dto
        End If

        'Se não existir justificação individual a falta associada, verifica no grupo
        Return GetJustificacaoFaltaHerdadaDoGrupo(pkFaltaFuncionario, sF)
    End Function

    ''' <summary>
    ''' Returns the justification linked to this absence, with its attachments and the absence's
    ''' ObservacoesSA. Returns Nothing when there is no link, the record is not found, or it has no
    ''' attachments.
    ''' </summary>
    Private Function GetJustificacaoFaltaDireta(ByVal pkFaltaFuncionario As Integer,
                                                ByVal sF As FaltasService) As DTOJustificacaoFalta
        Dim iPKJustifFalta As Integer = sF.GetPKJustificacaoFaltaDaFalta(pkFaltaFuncionario)
        If iPKJustifFalta = 0 Then
            'Não existe nenhuma justificação criada
            Return Nothing
        End If
        Dim tabDadosJustifFalta As New JustificacaoFalta(iPKJustifFalta)
        If tabDadosJustifFalta.IsNew Then Return Nothing

        'Existe ligação entre a falta funcionario e uma justificacãoFalta

        'Carregar os anexos desta justificacãoFalta
        Dim lAnexos As List(Of DTOAnexoFalta) = sF.GetAnexosJustificacaoFalta(tabDadosJustifFalta.Pk_JustificacaoFalta)
        ' A justification with no attachment is treated as absent, so the group lookup can still
        ' find one on another absence.
        If Not lAnexos.Any() Then Return Nothing 'Sem anexo é como nada que lhe tivesse sido associado

        Dim sObservacoesAurotizacao As String = New FaltasFuncionario(pkFaltaFuncionario).ObservacoesSA

        Dim dto As New DTOJustificacaoFalta(tabDadosJustifFalta.Pk_JustificacaoFalta, tabDadosJustifFalta.Fk_FaltaFuncionario,
                                            tabDadosJustifFalta.Justificacao, lAnexos,
                                            tabDadosJustifFalta.JustificacaoAceite, sObservacoesAurotizacao, Nothing,
                                            If(tabDadosJustifFalta.DataJustificacaoAceiteHasValue,
                                               New Date?(tabDadosJustifFalta.DataJustificacaoAceite), CType(Nothing, Date?)))
        Return dto
    End Function

    ''' <summary>
    ''' Looks for a justification on the other absences of the same registration group. The DTO
    ''' returned belongs to that other absence, including its absence id and observations.
    ''' </summary>
    Private Function GetJustificacaoFaltaHerdadaDoGrupo(ByVal pkFaltaFuncionario As Integer,
                                                        ByVal sF As FaltasService) As DTOJustificacaoFalta
        ' An ungrouped absence is left out of the dictionary, so the ContainsKey test ends the
        ' lookup.
        Dim dicFaltaFunc_Grupo As Dictionary(Of Integer, Integer) = GetFaltas_GrupoFalta(New List(Of Integer) From {pkFaltaFuncionario})
        If dicFaltaFunc_Grupo.ContainsKey(pkFaltaFuncionario) = False Then Return Nothing
        Dim pkGrupo As Integer = dicFaltaFunc_Grupo(pkFaltaFuncionario)
        If pkGrupo = 0 Then Return Nothing

        Dim sSQL As String = "SELECT " & FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.FaltasFuncionario & " "
        ' The absence itself is excluded, since its direct justification was already checked by
        ' the caller.
        sSQL &= "WHERE (" & FaltasFuncionario.GrupoRegistoFaltaColumn.QualifiedName & " = @Grupo) AND (" &
                FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & " <> @Pk) "
        Dim dt As DataTable = SQL.Q([Shared].BdItem.Pessoal, sSQL, SQL.Parameter(Of Integer)("Grupo", pkGrupo), SQL.Parameter(Of Integer)("Pk", pkFaltaFuncionario))
        For Each dr As DataRow In dt.Rows
            Dim pkFaltaFuncDoGrupo As Integer = dr.Try(FaltasFuncionario.Columns.Pk_FaltaFuncionario, 0)
            If pkFaltaFuncDoGrupo = 0 Then Continue For

            ' The first group member with a justification that has attachments wins; others are
            ' not read.
            Dim dtoJusti As DTOJustificacaoFalta = GetJustificacaoFaltaDireta(pkFaltaFuncDoGrupo, sF)
            If dtoJusti IsNot Nothing Then
                Return dtoJusti
            End If
        Next

        Return Nothing
    End Function

    Public Enum TipoAnexoComunicacao
        Todos = 0
        Justificacao = 1
        Convocatoria = 2
    End Enum

    ''' <param name="isJustificacao">Se pretende que retorne a justificação ou a convocatoria</param>
    Public Function GetJustificacaoComunicacaoFalta_JustificacaoOuConvocatoria(ByVal grupoComunicacao As Integer, ByVal isJustificacao As Boolean, Optional ByVal tipoAnexoComunicacao As FaltasServiceNew.TipoAnexoComunicacao = FaltasServiceNew.TipoAnexoComunicacao.Todos) As DTOJustificacaoFalta
        ' Returns the group's justification or summons with its attachments. A group of 0 returns
        ' Nothing.
        If (grupoComunicacao = 0) Then
            Return Nothing
        End If

        Dim tabDadosJustifFalta As New JustificacaoFalta(JustificacaoFalta.Columns.GrupoComunicacao, grupoComunicacao)
        If tabDadosJustifFalta.IsNew AndAlso tipoAnexoComunicacao = FaltasServiceNew.TipoAnexoComunicacao.Todos AndAlso isJustificacao Then Return Nothing
        If Not tabDadosJustifFalta.IsNew AndAlso tipoAnexoComunicacao = FaltasServiceNew.TipoAnexoComunicacao.Todos AndAlso Not isJustificacao Then Return Nothing

        'Carregar os anexos desta justificacaoFalta
        Dim lAnexos As List(Of DTOAnexoFalta) = GetAnexoJustificacaoComunicacaoFalta_JustificacaoOuConvocatoria(grupoComunicacao)
        ' The filter uses each attachment's justification link: greater than 0 for Justificacao, 0
        ' or null for Convocatoria.
        If tipoAnexoComunicacao = FaltasServiceNew.TipoAnexoComunicacao.Justificacao Then
            lAnexos = lAnexos.Where(Function(x) x._Fk_JustificacaoFalta.GetValueOrDefault() > 0).ToList()
        ElseIf tipoAnexoComunicacao = FaltasServiceNew.TipoAnexoComunicacao.Convocatoria Then
            lAnexos = lAnexos.Where(Function(x) x._Fk_JustificacaoFalta.GetValueOrDefault() = 0).ToList()
        End If


        ' The DTO is built even when no justification record exists, in which case its fields come
        ' from the unsaved record. Observations come from the group's first communication.
        Dim dto As New DTOJustificacaoFalta(tabDadosJustifFalta.Pk_JustificacaoFalta, tabDadosJustifFalta.Fk_FaltaFuncionario,
                                            tabDadosJustifFalta.Justificacao, lAnexos,
                                            tabDadosJustifFalta.JustificacaoAceite, GetObservacoesAT(grupoComunicacao), grupoComunicacao,
                                            If(tabDadosJustifFalta.DataJustificacaoAceiteHasValue,
                                               New Date?(tabDadosJustifFalta.DataJustificacaoAceite), CType(Nothing, Date?)))
        Return dto
    End Function

    ''' <summary>
    ''' Takes pairs of attachment PK and communication PK and returns the attachment PKs whose
    ''' communication no longer exists. Pairs with a communication id of 0 or less are never
    ''' orphans.
    ''' </summary>
    Public Function GetAnexosOrfaos(ByVal paresAnexoComunicacao As List(Of Tuple(Of Integer, Integer))) As List(Of Integer)
        Dim lstAnexosOrfaos As New List(Of Integer)
        If paresAnexoComunicacao Is Nothing OrElse Not paresAnexoComunicacao.Any() Then Return lstAnexosOrfaos

        ' Distinct positive communication ids are checked in one query, so repeated ids cost
        ' nothing extra.
        Dim lIdsUnicos As List(Of Integer) = paresAnexoComunicacao.Where(Function(x) x.Item2 > 0).Select(Function(x) x.Item2).Distinct().ToList()
        If Not lIdsUnicos.Any() Then Return lstAnexosOrfaos

        Dim sComando As String = "SELECT " & ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName & " "
        sComando &= "FROM " & Tables.ComunicacaoFalta & " "
        sComando &= "WHERE (" & ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(lIdsUnicos, "") & ") "

        Dim dt As DataTable = SQL.Q([Shared].BdItem.Pessoal, sComando, SQL.EmptyParam)
        Dim lst = dt.ColumnAsList("Pk_ComunicacaoFaltas")

        For Each tupla As Tuple(Of Integer, Integer) In paresAnexoComunicacao
            ' Example: pairs (10, 5) and (11, 7) where only communication 5 exists return [11].
            If tupla.Item2 > 0 AndAlso Not lst.Contains(tupla.Item2) Then
                'Não existe a comunicacao associada. Logo é orfão
                lstAnexosOrfaos.Add(tupla.Item1)
            End If
        Next

        Return lstAnexosOrfaos
    End Function

    ''' <summary>
    ''' Returns the attachments of a communication group, dropping those whose linked communication
    ''' was deleted.
    ''' </summary>
    Public Function GetAnexoJustificacaoComunicacaoFalta_JustificacaoOuConvocatoria(ByVal grupoComunicacao As Integer) As List(Of DTOAnexoFalta)
        Dim ds As DataSet = DALIMAGENS.DB.Select().From(DALIMAGENS.JustificacaoFaltas_Pessoal.Schema).Where(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.GrupoComunicacao).IsEqualTo(grupoComunicacao).ExecuteDataSet()

        Dim lAnexosComunicacao As New List(Of Tuple(Of Integer, Integer))
        For Each dr As DataRow In ds.Tables(0).Rows
            lAnexosComunicacao.Add(Tuple.Create(dr.Try("Pk_JustificacaoFaltaPessoal", 0),
                                                dr.Try("Fk_ComunicacaoFalta", 0)))
        Next
        ' Each attachment is paired with its communication id, 0 when it has none, so group-level
        ' attachments are never treated as orphans.
        Dim lAnexosOrfaos As List(Of Integer) = GetAnexosOrfaos(lAnexosComunicacao)

        'Caso tenha anexos associados há uma comunicação com justificação ou convocatória em uma comunicação rejeitada. Gerou-se um anexo orfão porque a comunicação associada não existe mais
        'Segue um filtro da DataTable para eliminar da listagem de anexos devolvidos esses anexos orfaos
        If lAnexosOrfaos.Any Then
            ' Rows are removed from the last index down, so removing a row does not shift the
            ' indexes still to be visited.
            For i As Integer = ds.Tables(0).Rows.Count - 1 To 0 Step -1
                If lAnexosOrfaos.Contains(ds.Tables(0).Rows(i).Try("Pk_JustificacaoFaltaPessoal", 0)) Then ds.Tables(0).Rows.RemoveAt(i)
            Next
        End If

        ' The remaining rows are turned into DTOs by FaltasService.
        Return New FaltasService().GetAnexosFromDT(ds.Tables(0))
    End Function

    ''' <summary>
    ''' Deletes a justification and all attachments listed in the DTO, logging each delete first.
    ''' Nothing happens for a null DTO.
    ''' </summary>
    Public Sub DeleteJustificacaoComunicacaoFalta_JustificacaoOuConvocatoria(ByVal dto As DTOJustificacaoFalta, ByVal utilizadorLOG As String)
        If dto Is Nothing Then
            Return
        End If

        Dim tabPes As New TabelasGeraisService()

        'Apaga as justificações
        If dto._PKJustificacaoFalta <> 0 Then
            ' The justification is only deleted when its PK is nonzero, but the attachments below
            ' are deleted either way.
            tabPes.SaveRegistoLOG(Date.Now.Year, "APAGOU JUSTIFICACAO FALTA (COMUNICACAO)", "Apagou o Justificacao Falta PK:" & CStr(dto._PKJustificacaoFalta), Nothing, utilizadorLOG)
            JustificacaoFalta.Delete(dto._PKJustificacaoFalta)
        End If

        'Apaga os anexos de justificação ou da convocatoria (já que os datasets podem ter isso misturado)
        If dto._ListaAnexos IsNot Nothing AndAlso dto._ListaAnexos.Any() Then
            ' Attachments are deleted one by one, whether they belong to a justification or to a
            ' summons.
            For Each dtoAnexo As DTOAnexoFalta In dto._ListaAnexos
                tabPes.SaveRegistoLOG(Date.Now.Year, "APAGOU ANEXO JUSTIFICACAO/CONVOCATORIA FALTA (COMUNICACAO)", "Apagou o Anexo PK:" & CStr(dtoAnexo._PKAnexo) & " Nome:" & dtoAnexo._NomeAnexo & "", Nothing, utilizadorLOG)
                DALIMAGENS.JustificacaoFaltas_Pessoal.Delete(dtoAnexo._PKAnexo)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the Observacoes of one communication, or an empty string when it is not found.
    ''' </summary>
    Public Function GetObservacoesATById(ByVal idComunicacaoFaltas As Integer) As String
        Return DB.Select(ComunicacaoFalta.Columns.Observacoes).From(ComunicacaoFalta.Schema).
            Where(ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas).IsEqualTo(idComunicacaoFaltas).ExecuteDataSet.Tables(0).FirstCell(Of String)("")
    End Function
    ''' <summary>
    ''' Returns the Observacoes of the first communication found in the group, or an empty string
    ''' when none.
    ''' </summary>
    Public Function GetObservacoesAT(ByVal grupoComunicacao As Integer) As String
        Return DB.Select(ComunicacaoFalta.Columns.Observacoes).From(ComunicacaoFalta.Schema).
            Where(ComunicacaoFalta.Columns.GrupoComunicacao).IsEqualTo(grupoComunicacao).ExecuteDataSet.Tables(0).FirstCell(Of String)("")
    End Function
    ''' <summary>
    ''' Lista de tempos/horas a aparecer no dropdownlist da tabela da comunicação de faltas
    ''' </summary>
    Public Shared Function GetDTTemposHoras(isDocente As Boolean) As DataTable
        ' Builds the dropdown source: 0 to 7 tempos for teaching staff, 0 to 4 hours plus a
        ' half-day entry with ID -9 for others. ID 0 shows "--".
        Dim dt As New DataTable()
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()
        If isDocente Then
            dt.Rows.Add(0, "--")
            dt.Rows.Add(1, "1")
            dt.Rows.Add(2, "2")
            dt.Rows.Add(3, "3")
            dt.Rows.Add(4, "4")
            dt.Rows.Add(5, "5")
            dt.Rows.Add(6, "6")
            dt.Rows.Add(7, "7")
        Else
            dt.Rows.Add(0, "--")
            dt.Rows.Add(1, "1")
            dt.Rows.Add(2, "2")
            dt.Rows.Add(3, "3")
            dt.Rows.Add(4, "4")
            dt.Rows.Add(-9, "1/2 dia")
        End If

        Return dt
    End Function
    ''' <summary>
    ''' Returns one entry per communication in the group with its date, day count, tempos, hours,
    ''' half-day and authorization.
    ''' </summary>
    Public Function GetDiasComunicacaoFaltaPeloGrupo(ByVal grupoComunicacao As Integer) As List(Of DTODiaTemposHoras)
        Dim ds As DataTable = DB.Select(ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas, ComunicacaoFalta.Columns.DiaFalta, ComunicacaoFalta.Columns.NumDias,
                                        ComunicacaoFalta.Columns.Horas, ComunicacaoFalta.Columns.Tempos, ComunicacaoFalta.Columns.MeioDia, ComunicacaoFalta.Columns.Autorizacao) _
            .From(ComunicacaoFalta.Schema).Where(ComunicacaoFalta.Columns.GrupoComunicacao).IsEqualTo(grupoComunicacao).ExecuteDataSet.Tables(0)
        Dim llst As New List(Of DTODiaTemposHoras)
        For Each dr As DataRow In ds.Rows
            Dim idComunicacaoFaltas As Integer = dr.Try(ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas, 0)
            ' A null date falls back to Date.MinValue before formatting.
            Dim diaFalta As String = dr.Try(Of Date)(ComunicacaoFalta.Columns.DiaFalta, Date.MinValue).To_ddmmyyyy_ZeroPadded
            Dim numDiasFalta As Integer = dr.Try(ComunicacaoFalta.Columns.NumDias, 0)
            Dim temposlErro As Integer = dr.Try(ComunicacaoFalta.Columns.Tempos, 0)
            Dim horaFalta As Integer = dr.Try(ComunicacaoFalta.Columns.Horas, 0)
            Dim meioDia As Boolean = dr.Try(Of Boolean)(ComunicacaoFalta.Columns.MeioDia, False)
            Dim autorizacao As String = dr.Try(Of String)(ComunicacaoFalta.Columns.Autorizacao, "")


            llst.Add(New DTODiaTemposHoras(idComunicacaoFaltas, diaFalta, numDiasFalta, temposlErro, horaFalta, meioDia, autorizacao))
        Next
        Return llst
    End Function

    ''' <summary>
    ''' Dias e respetivos tempos/horas para uma falta de funcionário. Verificando direta e indiretamente no caso de grupos
    ''' </summary>
    Public Function GetDiaFaltaFuncionarioDireta(ByVal idFaltaFuncionario As Integer, ByVal isDocente As Boolean) As List(Of DTODiaTemposHoras)
        ' Returns the days and partial amounts of an absence's group records that belong to the
        ' same employee and have communication id 0. Falls back to the single record itself when
        ' that gives nothing.
        Dim llst As New List(Of DTODiaTemposHoras)
        Dim tabFaltaFunc As New FaltasFuncionario(idFaltaFuncionario)
        If tabFaltaFunc.IsNew Then Return llst

        ' Group records are read only when the record has a group; the employee filter keeps the
        ' same person's records.
        If tabFaltaFunc.GrupoRegistoFaltaHasValue AndAlso tabFaltaFunc.GrupoRegistoFalta > 0 Then
            Dim ds As DataTable = DB.Select(FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo, FaltasFuncionario.Columns.Horas, FaltasFuncionario.Columns.MeioDia) _
                .From(FaltasFuncionario.Schema).Where(FaltasFuncionario.Columns.GrupoRegistoFalta).IsEqualTo(tabFaltaFunc.GrupoRegistoFalta) _
                .And(FaltasFuncionario.Columns.Id_Funcionario).IsEqualTo(tabFaltaFunc.Id_Funcionario) _
                .And(FaltasFuncionario.Columns.Fk_ComunicacaoFalta).IsEqualTo(0) _
                .ExecuteDataSet.Tables(0)

            For Each dr As DataRow In ds.Rows
                Dim diaFalta As String = dr.Try(Of Date)(FaltasFuncionario.Columns.Data_Falta, Date.MinValue).To_ddmmyyyy_ZeroPadded
                ' A Docente keeps only tempos, anyone else only hours and half-day, so fields for
                ' the other kind are always 0 or False.
                Dim temposlErro As Integer = If(isDocente, dr.Try(FaltasFuncionario.Columns.Tempo, 0), 0)
                Dim horaFalta As Integer = If(isDocente, 0, dr.Try(FaltasFuncionario.Columns.Horas, 0))
                Dim meioDia As Boolean = If(isDocente = True, False, dr.Try(Of Boolean)(FaltasFuncionario.Columns.MeioDia, False))

                ' The third DTO argument, where the group method puts the day count, gets 1 for a
                ' full day and 0 for a partial one. Example: 2 hours for a non-Docente gives 0.
                Dim autorizacao As Integer = If(temposlErro = 0 AndAlso horaFalta = 0 AndAlso meioDia = False, 1, 0)

                llst.Add(New DTODiaTemposHoras(0, diaFalta, autorizacao, temposlErro, horaFalta, meioDia, ""))
            Next
        End If

        ' When the group gave no rows, including an ungrouped record or a group whose records all
        ' have a communication, one entry is built from the record itself using the same rules.
        If Not llst.Any Then
            Dim diaFalta As String = tabFaltaFunc.Data_Falta.To_ddmmyyyy_ZeroPadded
            Dim temposlErro As Integer = If(isDocente, tabFaltaFunc.Tempo, 0)
            Dim horaFalta As Integer = If(isDocente, 0, tabFaltaFunc.Horas)
            Dim meioDia As Boolean = If(isDocente = True, False, tabFaltaFunc.MeioDia)
            Dim autorizacao As Integer = If(temposlErro = 0 AndAlso horaFalta = 0 AndAlso meioDia = False, 1, 0)
            llst.Add(New DTODiaTemposHoras(0, diaFalta, autorizacao, temposlErro, horaFalta, meioDia, ""))
        End If

        Return llst
    End Function

End Class
End Namespace
