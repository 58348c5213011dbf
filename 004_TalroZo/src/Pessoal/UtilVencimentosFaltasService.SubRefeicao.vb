' Collects the absences that count against the Subsidio Refeição for one salary record and returns
' them with a second list of absence keys. With no salary record yet, it queries the employee's
' unassigned absences over a window ending in the given month and keeps full days on the weekdays
' flagged in the employee's Recebe_* settings, up to DiasUteisSR of them. Vacation-type absences
' from a second query are merged into the same table before counting, and the flagged-weekday
' check sorts some of them into the second list. With an existing record, it reads back the links
' already stored for that record instead.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports TalroZo.DALDTOs
Imports InovarDal

Imports System.Data.SqlClient

Imports InovarDal.SubSonicHelper

Imports SubSonic
Imports InovarDal.DALPESSOAL


Namespace Pessoal

    Partial Public Class UtilVencimentosFaltasService

#Region "Calcula Faltas a Descontar"


#Region "Subsidio Refeição"


        ''' <summary>
        ''' Works in two modes, picked by PKVencimento and JaTemUmVencimento. The first element of
        ''' the tuple holds the absences to show or discount. The second element holds only keys of
        ''' vacation-type absences that fall on a plain working day the employee is not flagged for.
        ''' </summary>
        Public Function CalculaFaltasDescontaVencimento_SubRefeicao(PKPessoal As Integer, PKVencimento As Integer, Ano As Integer, Mes As Integer, Docente As Boolean, DescontaSS As Boolean, DiasUteisSR As Integer, JaTemUmVencimento As Boolean, IDVencimentoOpcional As Integer, FKCategoriaProfissional As Integer) As Tuple(Of List(Of DTOVencimentoFaltasDescontar), List(Of Integer))

            ' Filled in both modes and returned as the first tuple element.
            Dim listaRetorno As New List(Of DTOVencimentoFaltasDescontar)
            ' Filled only in the calculation mode. It stays empty when the stored links are read.
            Dim PKFaltasFuncionarioSemSubsidioRefeicao As New List(Of Integer)

            Dim UtilServices As New TalroZo.GLOBAL_.UtilService
            Dim PessoalServices As New PessoalService

            ' Calculation runs only for a new record that has no salary record yet. A nonzero
            ' PKVencimento, or JaTemUmVencimento set to True, sends control to the stored-links
            ' branch.
            If PKVencimento = 0 And Not JaTemUmVencimento Then

                ' An out-of-range month returns two empty lists. There is no check for zero or
                ' negative months.
                If Mes > 12 Then
                    Return Tuple.Create(listaRetorno, PKFaltasFuncionarioSemSubsidioRefeicao)
                End If

                '------- Dias Semana Subsidio Refeição
                Dim ListaDiasSemanaSubsidioRefeicao As New List(Of DayOfWeek)

                Dim DiasSemanaSubRef As DTOPessoalDiasSemanaSubRef
                ' Only Monday to Friday can enter the list, so an absence on a weekend never
                ' passes the weekday checks further down.
                DiasSemanaSubRef = PessoalServices.GetDiasSemanaPessoalSubRefeicao(PKPessoal)

                If DiasSemanaSubRef.Recebe_Segunda Then
                    ListaDiasSemanaSubsidioRefeicao.Add(DayOfWeek.Monday)
                End If
                If DiasSemanaSubRef.Recebe_Terca Then
                    ListaDiasSemanaSubsidioRefeicao.Add(DayOfWeek.Tuesday)
                End If
                If DiasSemanaSubRef.Recebe_Quarta Then
                    ListaDiasSemanaSubsidioRefeicao.Add(DayOfWeek.Wednesday)
                End If
                If DiasSemanaSubRef.Recebe_Quinta Then
                    ListaDiasSemanaSubsidioRefeicao.Add(DayOfWeek.Thursday)
                End If
                If DiasSemanaSubRef.Recebe_Sexta Then
                    ListaDiasSemanaSubsidioRefeicao.Add(DayOfWeek.Friday)
                End If

                '------- Cálculo Faltas
                Dim DataMinima As Date = Nothing
                Dim DataMaxima As Date = Nothing
                Dim DataMaximaFerias As Date = Nothing

                ' Pads single-digit months so the built string reads like "01-03-2021" for March
                ' before CDateMinha parses it.
                Dim MesFaltas As String = Mes

                If Mes < 10 Then
                    MesFaltas = "0" & Mes
                End If

                ' The window starts four months before the first day of the given month. For Mes=3
                ' and Ano=2021, DataMinima is 2020-11-01 and DataMaxima is 2021-02-28, the last
                ' day of the previous month.
                DataMinima = DateAdd(DateInterval.Month, -4, UtilServices.CDateMinha("01-" & MesFaltas & "-" & Ano)).Date
                DataMaxima = DateAdd(DateInterval.Day, -1, UtilServices.CDateMinha("01-" & MesFaltas & "-" & Ano)).Date

                ' Vacation-type absences may reach the end of the given month itself. For the same
                ' example this gives 2021-03-31.
                DataMaximaFerias = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, UtilServices.CDateMinha("01-" & MesFaltas & "-" & Ano))).Date

                Dim sqlFaltas As String

                ' The returned list of absence-type keys is pasted straight into the IN clause. It
                ' depends on DescontaSS.
                Dim qFaltasDescontadas As String = DaListaFaltasDescontamSubRefeicao_SemFerias(DescontaSS)
                ' The first half of the UNION selects full-day absences, where Tempo, Horas and
                ' MeioDia are all zero or null. It sets Tempos and Horas to 0 so the loop below
                ' counts each one as a whole day.
                sqlFaltas = DB.Select(New String() {FaltasFuncionario.Columns.Pk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta, Falta.Columns.Descr, "CAST(0 AS INT) AS Tempos, CAST(0 AS FLOAT) AS Horas"}) _
                   .From(FaltasFuncionario.Schema).InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn).BuildSqlStatement()

                sqlFaltas = sqlFaltas & "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & FaltasFuncionario.Columns.Id_Falta & " IN " + qFaltasDescontadas + ") AND (" & UtilServices.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "DataInicio", "DataFim") & ") "
                sqlFaltas = sqlFaltas & "AND ((" & FaltasFuncionario.Columns.Tempo & " = 0 OR " & FaltasFuncionario.Columns.Tempo & " IS NULL) AND (" & FaltasFuncionario.Columns.Horas & " = 0 OR " & FaltasFuncionario.Columns.Horas & " IS NULL) AND (" & FaltasFuncionario.Columns.MeioDia & " = 0 OR " & FaltasFuncionario.Columns.MeioDia & " IS NULL)) "
                ' A value below -1 is treated as a negated salary-record key, and the query then
                ' matches absences already tied to that record. Otherwise it only matches absences
                ' not yet assigned, where Fk_Vencimento is 0.
                If IDVencimentoOpcional < -1 Then
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = @IDVencimentoOpcional) "
                Else
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
                End If

                ' The two selects have matching column order, so partial and full-day rows end up
                ' in one table.
                sqlFaltas = sqlFaltas & "UNION "

                ' The second half selects partial absences. A half-day (MeioDia nonzero) is
                ' reported as 3.5 hours, and otherwise the stored hours are used.
                sqlFaltas = sqlFaltas & "SELECT " & FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & ", " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ", " & Falta.DescrColumn.QualifiedName & ", isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ",0) AS Tempos, case when (isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ",0)<>0) "
                sqlFaltas = sqlFaltas & "then 3.5 else isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ",0) end AS Horas "
                sqlFaltas = sqlFaltas & "FROM " & DALPESSOAL.Tables.FaltasFuncionario & " INNER JOIN "
                sqlFaltas = sqlFaltas & DALPESSOAL.Tables.Falta & " ON " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " = " & Falta.Pk_FaltaColumn.QualifiedName & " "
                sqlFaltas = sqlFaltas & "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & FaltasFuncionario.Columns.Id_Falta & " IN " + qFaltasDescontadas + ") AND (" & UtilServices.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "@DataInicio", "@DataFim") & ") "
                sqlFaltas = sqlFaltas & "AND ((isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ",0) >0) OR (isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ",0) > 0) OR (isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ",0) <> 0)) "
                If IDVencimentoOpcional < -1 Then
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = @IDVencimentoOpcional) "
                Else
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
                End If


                ' The ORDER BY applies to the whole UNION and decides which absences are used up
                ' first by the DiasUteisSR limit. From 2020 on the oldest come first; before 2020
                ' the newest come first.
                If Ano >= 2020 Then
                    sqlFaltas = sqlFaltas & "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " ASC"
                Else
                    sqlFaltas = sqlFaltas & "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " DESC"
                End If

                ' The parameter is negated back to a positive key. For example,
                ' IDVencimentoOpcional = -57 matches Fk_Vencimento = 57.
                Dim dtFaltasEUteis As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlFaltas, SQL.Parameter("PKPessoal", PKPessoal),
                                            SQL.Parameter("DataInicio", DataMinima.Date),
                                            SQL.Parameter("DataFim", DataMaxima.Date),
                                            SQL.Parameter("IDVencimentoOpcional", -1 * IDVencimentoOpcional))

                ' The same query shape is reused for the vacation-type keys, but the window ends
                ' at DataMaximaFerias instead of DataMaxima.
                Dim qFerias As String = DaListaFaltasDescontamSubRefeicao_Ferias(DescontaSS)
                sqlFaltas = DB.Select(New String() {FaltasFuncionario.Columns.Pk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta, Falta.Columns.Descr, "CAST(0 AS INT) AS Tempos, CAST(0 AS INT) AS Horas"}) _
                          .From(FaltasFuncionario.Schema).InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn).BuildSqlStatement()

                sqlFaltas = sqlFaltas & "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & FaltasFuncionario.Columns.Id_Falta & " IN " + qFerias + ") AND (" & UtilServices.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "DataInicio", "DataFimFerias") & ") "
                sqlFaltas = sqlFaltas & "AND ((" & FaltasFuncionario.Columns.Tempo & " = 0 OR " & FaltasFuncionario.Columns.Tempo & " IS NULL) AND (" & FaltasFuncionario.Columns.Horas & " = 0 OR " & FaltasFuncionario.Columns.Horas & " IS NULL) AND (" & FaltasFuncionario.Columns.MeioDia & " = 0 OR " & FaltasFuncionario.Columns.MeioDia & " IS NULL)) "
                If IDVencimentoOpcional < -1 Then
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = @IDVencimentoOpcional) "
                Else
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
                End If

                sqlFaltas = sqlFaltas & "UNION "
                sqlFaltas = sqlFaltas & "SELECT " & FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & ", " & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ", " & Falta.DescrColumn.QualifiedName & ", isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ",0) AS Tempos, case when (isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ",0)<>0) "
                sqlFaltas = sqlFaltas & "then 3.5 else isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ",0) end AS Horas "
                sqlFaltas = sqlFaltas & "FROM " & DALPESSOAL.Tables.FaltasFuncionario & " INNER JOIN "
                sqlFaltas = sqlFaltas & DALPESSOAL.Tables.Falta & " ON " & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " = " & Falta.Pk_FaltaColumn.QualifiedName & " "
                sqlFaltas = sqlFaltas & "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & FaltasFuncionario.Columns.Id_Falta & " IN " + qFerias + ") AND (" & UtilServices.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "@DataInicio", "@DataFimFerias") & ") "
                sqlFaltas = sqlFaltas & "AND ((isnull(" & FaltasFuncionario.TempoColumn.QualifiedName & ",0) >0) OR (isnull(" & FaltasFuncionario.HorasColumn.QualifiedName & ",0) > 0) OR (isnull(" & FaltasFuncionario.MeioDiaColumn.QualifiedName & ",0) <> 0)) "
                If IDVencimentoOpcional < -1 Then
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = @IDVencimentoOpcional) "
                Else
                    sqlFaltas = sqlFaltas & " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
                End If
                ' This is appended after the second SELECT's conditions, so it filters only the
                ' partial-absence half of the vacation query.
                sqlFaltas = sqlFaltas & "AND (" & Falta.LetraColumn.QualifiedName & " <> 'F94') "

                If Ano >= 2020 Then
                    sqlFaltas = sqlFaltas & "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " ASC"
                Else
                    sqlFaltas = sqlFaltas & "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " DESC"
                End If

                Dim dtFeriasEUteis As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlFaltas, SQL.Parameter("PKPessoal", PKPessoal),
                                            SQL.Parameter("DataInicio", DataMinima.Date),
                                            SQL.Parameter("DataFimFerias", DataMaximaFerias.Date),
                                            SQL.Parameter("DataFim", DataMaxima.Date),
                                            SQL.Parameter("IDVencimentoOpcional", -1 * IDVencimentoOpcional))

                ' Each vacation row is checked against the weekdays and then copied into the main
                ' table, whatever the result of the check.
                For Each Row As DataRow In dtFeriasEUteis.Rows

                    Dim DataFaltaRow As Date = DataRows.Try(Row, "Data_Falta", New Date(1900, 1, 1)).Date

                    If Not ListaDiasSemanaSubsidioRefeicao.Contains(DataFaltaRow.DayOfWeek) Then
                        ' A row lands in the second list only if it is a weekday the employee is
                        ' not flagged for, and not a weekend or a holiday (CheckFeriado).
                        If DataFaltaRow.DayOfWeek <> DayOfWeek.Saturday AndAlso DataFaltaRow.DayOfWeek <> DayOfWeek.Sunday AndAlso Not New TabelasGeraisService().CheckFeriado(DataFaltaRow, DataFaltaRow.Year) Then
                            PKFaltasFuncionarioSemSubsidioRefeicao.Add(DataRows.Try(Row, "Pk_FaltaFuncionario", 0))
                        End If
                    End If

                    ' Imported rows are appended after the already-sorted rows. Vacation absences
                    ' are therefore reached last in the counting loop.
                    dtFaltasEUteis.ImportRow(Row)
                Next

                ' Counts full days taken so far. Partial absences do not advance it.
                Dim IdxDiasUteisSR As Integer = 0


                For Each Row As DataRow In dtFaltasEUteis.Rows

                    ' Stops once DiasUteisSR full days are collected. With DiasUteisSR = 0 nothing
                    ' is added.
                    If IdxDiasUteisSR >= DiasUteisSR Then
                        Exit For
                    End If

                    Dim DataFalta As Date = DataRows.Try(Row, "Data_Falta", New Date(1900, 1, 1)).Date
                    ' Absences on weekdays the employee is not flagged for are skipped and do not
                    ' count toward the limit.
                    If Not ListaDiasSemanaSubsidioRefeicao.Contains(DataFalta.DayOfWeek) Then
                        Continue For
                    End If

                    ' Holidays are left out. Because And does not short-circuit, CheckFeriado runs
                    ' for every row that reaches this line.
                    If Not DataFalta.DayOfWeek = DayOfWeek.Saturday And DataFalta.DayOfWeek <> DayOfWeek.Sunday And Not New TabelasGeraisService().CheckFeriado(DataFalta, DataFalta.Year) Then

                        Dim Tempo As Double = 0
                        ' Teaching staff are measured in Tempos and everyone else in Horas.
                        If Docente Then
                            Tempo = DataRows.Try(Row, "Tempos", 0.0)
                        Else
                            Tempo = DataRows.Try(Row, "Horas", 0.0)
                        End If

                        ' With DiasUteisSR = 2 and rows full Mon, 3.5h Tue, full Wed, full Thu:
                        ' Mon is added with the count at 1, Tue is added with the count still 1,
                        ' Wed is added with the count at 2, and the loop exits before Thu.
                        If Tempo = 0 Then
                            IdxDiasUteisSR += 1
                        End If

                        ' A first key of 0 marks an entry not yet stored. Partial absences carry
                        ' their Tempo; full days carry 0.
                        Dim NovaFaltaVencimento As New DTOVencimentoFaltasDescontar(0, PKVencimento, CInt(Row.Item("PK_FaltaFuncionario")), DataFalta.To_ddmmyyyy_ZeroPadded(), CStr(Row.Item("Descr")), Tempo, True, -1, False, 0)
                        listaRetorno.Add(NovaFaltaVencimento)
                    End If
                Next

                ' Receives the finished list along with the same Docente and DiasUteisSR inputs
                ' and the category key. It runs before the tuple is returned.
                CheckPKFaltasFuncionariosPassarTemposDias_SubRef(listaRetorno, Docente, DiasUteisSR, FKCategoriaProfissional)

            Else

                ' Left joins keep a stored link even when its absence row, or the absence type, no
                ' longer exists. Those rows come back with null Data_Falta and Descr.
                Dim dtFaltasVencimento As DataSet = DB.Select(New String() {VencimentosSubsidioRefeicaoFalta.Columns.Pk_VencimentoSubsidioRefeicaoFalta, VencimentosSubsidioRefeicaoFalta.Columns.Fk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta, Falta.Columns.Descr}) _
                          .From(VencimentosSubsidioRefeicaoFalta.Schema).LeftOuterJoin(FaltasFuncionario.Pk_FaltaFuncionarioColumn, VencimentosSubsidioRefeicaoFalta.Fk_FaltaFuncionarioColumn).LeftOuterJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                          .Where(VencimentosSubsidioRefeicaoFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                          .OrderDesc(FaltasFuncionario.Columns.Data_Falta) _
                          .ExecuteDataSet

                For Each DrFaltas As DataRow In dtFaltasVencimento.Tables(0).Rows

                    ' These placeholders stay in place when the joined absence is missing.
                    Dim Data As String = "--"
                    Dim Desc As String = "« Falta Apagada »"
                    Dim PKVencimentoSubsidioRefeicaoFalta As Integer = DataRows.Try(DrFaltas, "PK_VencimentoSubsidioRefeicaoFalta", 0)

                    If Not DrFaltas("Data_Falta") Is DBNull.Value Then
                        ' The date goes through a string and back through CDateMinha before being
                        ' formatted as dd/mm/yyyy.
                        Data = UtilServices.CDateMinha(CStr(DrFaltas("Data_Falta"))).To_ddmmyyyy_ZeroPadded()
                    End If

                    If Not DrFaltas("Descr") Is DBNull.Value Then
                        Desc = DrFaltas("Descr")
                    End If

                    ' Only links whose absence has no date are looked up again by the stored
                    ' link's key.
                    If Data = "--" Then
                        'Ver se a falta já está justificada noutro vencimento...
                        Dim FaltaJustificada As List(Of String) = New FaltasService().GetInfoFaltaApagadaComVencimento(PKPessoal, 0, 0, 0, 0, 0, PKVencimentoSubsidioRefeicaoFalta)

                        ' A blank first element leaves the placeholders. Otherwise the date gets a
                        ' " *" marker, and the description combines the second and third elements.
                        If Trim(FaltaJustificada(0)) <> "" Then
                            Data = FaltaJustificada(0) & " *"
                            Desc = FaltaJustificada(1) & " (Falta Apagada » " & FaltaJustificada(2) & ")"
                        End If
                    End If

                    ' Stored entries keep their link key and always show Tempo 0.
                    Dim NovaFaltaVencimento As New DTOVencimentoFaltasDescontar(PKVencimentoSubsidioRefeicaoFalta, PKVencimento, CInt(DrFaltas("FK_FaltaFuncionario")), Data, Desc, 0, True, -1, False, 0)

                    listaRetorno.Add(NovaFaltaVencimento)
                Next

            End If

            ' In the stored-links mode the second list is always empty.
            Return Tuple.Create(listaRetorno, PKFaltasFuncionarioSemSubsidioRefeicao)

        End Function


#End Region


#End Region

    End Class

End Namespace
