' Builds, for one staff member and one pay month, the lists of justified and unjustified absences
' whose time is deducted from base pay, each returned as a pair of DTO lists. Both functions
' follow the same shape. With no pay record yet (PKVencimento = 0), they query FaltasFuncionario
' over the four months before the pay month, keep at most 30 counted rows in date order, and push
' a single day-31 overflow row into the second list. With an existing pay record, they read back
' the rows already stored against it and relabel those whose absence record has gone. The
' unjustified variant also skips working-day-only absence types on weekends and holidays before
' applying the cap.
Imports System.Collections.Generic
Imports galnevex.DAL
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports TalroZo.GLOBAL_
Imports System.IO
Imports MilaLia.Utilizadores
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports SubSonic

Namespace Pessoal
Partial Public Class UtilVencimentosFaltasService

    ''' <summary>
    ''' Returns (VFD, VFD_FF_ANTERIOR). The first list holds the justified absences to deduct for
    ''' month Mes of year Ano. The second holds at most one row, a day-31 absence beyond the 30-row
    ''' cap, and is filled only when PKVencimento is 0. IDEscola only serves the pay-record lookup,
    ''' and Docente picks which time column is summed.
    ''' </summary>
    Public Function CalculaFaltasDescontaVencimento_Justificadas(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Docente As Boolean,
                                                                 ByVal PKVencimento As Integer, ByVal Ano As Integer, ByVal Mes As Integer,
                                                                 ByVal DescontaSS As Boolean, ByVal IdVencimentoOpcional As Integer) As Tuple(Of List(Of DALDTOs.DTOVencimentoFaltasDescontar), List(Of DALDTOs.DTOVencimentoFaltasDescontar))
        ' Primary result: in the live branch it holds at most 30 rows, in the stored branch every
        ' row saved for the pay record.
        Dim VFD As New List(Of DALDTOs.DTOVencimentoFaltasDescontar)
        ' Overflow result; it stays empty whenever PKVencimento is nonzero or Mes is above 12.
        Dim VFD_FF_ANTERIOR As New List(Of DALDTOs.DTOVencimentoFaltasDescontar)
        Dim UtilServiceGlob As New UtilService
        Dim VencimentosUtilService As New UtilVencimentosService

        ' PKVencimento = 0 means nothing has been stored for this pay month yet, so candidates are
        ' computed live; a nonzero value reads the saved selection back instead.
        If PKVencimento = 0 Then ' não ainda não há PKVencimento para obter as Faltas a Descontar (foi buscar de FaltasFuncionario)
            ' A month above 12 returns two empty lists before any query runs; months below 1 are
            ' not checked here.
            If Mes > 12 Then Return Tuple.Create(VFD, VFD_FF_ANTERIOR)

            '################################################################################################
            '**OBTEM DATA INICIO E FIM
            '################################################################################################

            Dim DataInicio As String = ""
            Dim DataFim As String = ""
            Dim sMes As String = Mes
            ' Pads single-digit months so the text fed to CDateMinha is always dd-MM-yyyy, e.g.
            ' month 3 gives "01-03-" followed by the year.
            If Mes < 10 Then sMes = "0" & Mes


            ' The window starts on the first day of the fourth month before the pay month: for Mes
            ' = 3 it starts on the first of month 11 of the previous year, as DateAdd rolls the
            ' year back itself.
            DataInicio = DateAdd(DateInterval.Month, -4, UtilService.CDateMinha("01-" & sMes & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
            ' The window ends the day before the first of the pay month, i.e. the last day of the
            ' previous month, so the pay month's own absences are never included. Both bounds use
            ' the invariant culture so they match SQL Server style 105 (dd-mm-yyyy) in the CONVERT
            ' calls.
            DataFim = DateAdd(DateInterval.Day, -1, UtilService.CDateMinha("01-" & sMes & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)

            '################################################################################################
            '**OBTER PKVENCIMENTO PARA ÚLTIMO DIA DO MÊS
            '################################################################################################

            Dim PKVencimentoOutraFF As Integer = VencimentosUtilService.DaPKVencimento(IDEscola, PKPessoal, Ano, Mes)

            '################################################################################################
            '**OBTER LISTA  DE FALTAS JUSTIFICADAS A DESCONTAR
            '################################################################################################

            'Lista de Faltas a Descontar
            Dim ListaIDFaltasDescontar As String = DaListaFaltasDescontamVencBaseJustif(DescontaSS)

            'Query Faltas a Descontar
            Dim SqlFaltasDescontarVenc As String = DALPESSOAL.DB.Select(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario,
                                                            DALPESSOAL.FaltasFuncionario.Columns.Data_Falta,
                                                            DALPESSOAL.FaltasFuncionario.Columns.Tempo,
                                                            DALPESSOAL.FaltasFuncionario.Columns.Horas,
                                                            DALPESSOAL.FaltasFuncionario.Columns.MeioDia,
                                                            DALPESSOAL.Falta.Columns.Descr) _
                                       .From(DALPESSOAL.FaltasFuncionario.Schema) _
                                       .InnerJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn) _
                                       .BuildSqlStatement()
            ' ListaIDFaltasDescontar is spliced verbatim right after IN, so the string from
            ' DaListaFaltasDescontamVencBaseJustif must already carry its own parentheses. The
            ' date bounds travel as parameters and BETWEEN includes both ends.
            SqlFaltasDescontarVenc &= "WHERE (" & DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND " &
                                      "(" & DALPESSOAL.FaltasFuncionario.Columns.Id_Falta & " IN " & ListaIDFaltasDescontar & ") AND " &
                                             "(" & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) "

            ' When DaPKVencimento finds a pay record for the month, rows bound to no record (0)
            ' and rows already bound to that record are both eligible, so a recalculation sees the
            ' absences it claimed before.
            If PKVencimentoOutraFF <> 0 Then
                SqlFaltasDescontarVenc &= " AND (" & DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento & " IN (0, @PKVencimentoOutraFF)) "
            ElseIf IdVencimentoOpcional < -1 Then
                ' An optional pay record is passed as its negated id: only values below -1
                ' qualify, and the parameter multiplies by -1, so -57 filters on Fk_Vencimento =
                ' 57. Values 0 and -1 fall through to the unbound-only filter.
                SqlFaltasDescontarVenc &= " AND (" & DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento & " = @IdVencimentoOpcional) "
            Else
                ' Otherwise only absences never bound to any pay record are eligible.
                SqlFaltasDescontarVenc &= " AND (" & DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
            End If
            ' Ascending order matters because the 30-row cap below keeps the earliest absences of
            ' the window and drops the latest. All five parameters are always sent, even those the
            ' chosen filter does not reference.
            SqlFaltasDescontarVenc &= "ORDER BY " & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " ASC"

            'Execução da Query
            Dim DsFaltasDescontarVenc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SqlFaltasDescontarVenc, SQL.Parameter(Of Integer)("PKPessoal", PKPessoal), _
                                                                                                                                              SQL.Parameter(Of Integer)("PKVencimentoOutraFF", PKVencimentoOutraFF), _
                                                                                                                                              SQL.Parameter(Of String)("DataInicio", DataInicio), _
                                                                                                                                              SQL.Parameter(Of String)("DataFim", DataFim), _
                                                                                                                                              SQL.Parameter(Of Integer)("IDVencimentoOpcional", IdVencimentoOpcional * -1))

            '################################################################################################
            '**PREENCHER LISTA DE FALTAS JUSTIFICADAS A DESCONTAR
            ' ->MAXIMO 30 DIAS
            '################################################################################################
            Dim iTempoDias As Integer = 0

            ' Each row counts as one day whatever its hours; iTempoDias tracks rows accepted so
            ' far.
            For Each row As DataRow In DsFaltasDescontarVenc.Rows
                ' A null date falls back to the fixed default in the call, whose Day is 1, so it
                ' can never trigger the day-31 rule; .Date drops any time part.
                Dim DataFalta As Date = DataRows.Try(Of Date)(row, DALPESSOAL.FaltasFuncionario.Columns.Data_Falta, New Date(1900, 1, 1)).Date
                Dim TempoHoras As Double = 0

                ' Teachers are measured by the Tempo column, everyone else by Horas plus a
                ' half-day allowance. CInt rounds each stored value to a whole number before it is
                ' added, and a null column adds nothing.
                If Docente Then
                    If Not row(DALPESSOAL.FaltasFuncionario.Columns.Tempo) Is DBNull.Value Then
                        TempoHoras += CInt(row(DALPESSOAL.FaltasFuncionario.Columns.Tempo))
                    End If
                Else : 
                    If Not row(DALPESSOAL.FaltasFuncionario.Columns.Horas) Is DBNull.Value Then
                        TempoHoras += CInt(row(DALPESSOAL.FaltasFuncionario.Columns.Horas))
                    End If

                    ' A true MeioDia flag adds GetHorasMeiosDias(Ano) on top of any Horas, so a
                    ' half-day row with null Horas still carries the yearly half-day hours.
                    If Not row(DALPESSOAL.FaltasFuncionario.Columns.MeioDia) Is DBNull.Value Then
                        If row(DALPESSOAL.FaltasFuncionario.Columns.MeioDia) Then
                            TempoHoras += GetHorasMeiosDias(Ano)
                        End If
                    End If
                End If

                ' In practice only reached with iTempoDias exactly 30, since the loop exits the
                ' first time it gets here; this row's hours were already summed above.
                If iTempoDias >= 30 Then
                    ' The one exception to the cap: a 31st row dated on day 31 of its month is set
                    ' aside in VFD_FF_ANTERIOR. For example, 31 rows whose last falls on day 31
                    ' give 30 in VFD and 1 in the overflow; had it fallen on day 15 it would
                    ' simply be dropped.
                    If iTempoDias = 30 AndAlso DataFalta.Day = 31 Then
                        VFD_FF_ANTERIOR.Add(New DALDTOs.DTOVencimentoFaltasDescontar(0, PKVencimento, row(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario), _
                                                                            DataFalta.To_ddmmyyyy_ZeroPadded, _
                                                                            row(DALPESSOAL.Falta.Columns.Descr), _
                                                                            TempoHoras, _
                                                                            True, _
                                                                            -1, _
                                                                            False, _
                                                                            0))
                    End If

                    ' Every row after the 30th is discarded, whether or not it went to the
                    ' overflow list.
                    Exit For
                End If

                iTempoDias += 1

                ' The first argument is 0 because no stored base row exists yet, and PKVencimento
                ' is also 0 here. After the loop, CheckPKFaltasFuncionariosPassarTemposDias
                ' receives VFD only, never the overflow list.
                VFD.Add(New DALDTOs.DTOVencimentoFaltasDescontar(0, PKVencimento, row(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario), _
                                                                                   DataFalta.To_ddmmyyyy_ZeroPadded, _
                                                                                   row(DALPESSOAL.Falta.Columns.Descr), _
                                                                                   TempoHoras, _
                                                                                   True, _
                                                                                   -1, _
                                                                                   False, _
                                                                                   0))
            Next


            '################################################################################################
            '**CHECK SE ALGUM PK PASSOU UMA FALTA PARA A FrmFaltasJustificadas
            '################################################################################################
            CheckPKFaltasFuncionariosPassarTemposDias(VFD, Ano)

        Else 'já há pk vencimento para obter faltas a descontar (foi buscar a tabela vencimentos_FaltasJustificadas)
            '################################################################################################
            '**OBTEM QUERY
            '################################################################################################
            Dim DsFaltasDescontarVenc As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.VencimentosBaseFaltasJustificada.Columns.Pk_VencimentoBaseFaltaJustificada,
                                                             DALPESSOAL.VencimentosBaseFaltasJustificada.Columns.Fk_FaltaFuncionario,
                                                             DALPESSOAL.VencimentosBaseFaltasJustificada.Columns.TemposHoras,
                                                             DALPESSOAL.FaltasFuncionario.Columns.Data_Falta,
                                                             DALPESSOAL.Falta.Columns.Descr) _
                                                .From(DALPESSOAL.VencimentosBaseFaltasJustificada.Schema) _
                                                .LeftOuterJoin(DALPESSOAL.FaltasFuncionario.Pk_FaltaFuncionarioColumn, DALPESSOAL.VencimentosBaseFaltasJustificada.Fk_FaltaFuncionarioColumn) _
                                                .LeftOuterJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn) _
                                                .Where(DALPESSOAL.VencimentosBaseFaltasJustificada.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                                                .OrderDesc(DALPESSOAL.FaltasFuncionario.Columns.Data_Falta) _
                                                .ExecuteDataSet
            '################################################################################################
            '**PREENCHER LISTA
            '################################################################################################

            For Each Lin As DataRow In DsFaltasDescontarVenc.Tables(0).Rows
                ' The stored query left-joins from the saved rows and sorts by date descending,
                ' with no 30-row cap. A row whose FaltasFuncionario record no longer exists
                ' returns null date and description, so these placeholders stand in.
                Dim DataFalta As String = "--"
                Dim DescrFalta As String = "« Falta Apagada »"
                ' Key of the stored row, 0 if missing; it becomes the DTO's first argument and the
                ' lookup key for a deleted absence.
                Dim VencimentoBaseFaltaPK As Integer = DataRows.Try(Lin, "Pk_VencimentoBaseFaltaJustificada", 0)

                ' A present date goes through CDateMinha and To_ddmmyyyy_ZeroPadded, giving the
                ' same text form as the live branch.
                If Not Lin(DALPESSOAL.FaltasFuncionario.Columns.Data_Falta) Is DBNull.Value Then DataFalta = UtilService.CDateMinha(Lin(DALPESSOAL.FaltasFuncionario.Columns.Data_Falta)).To_ddmmyyyy_ZeroPadded
                If Not Lin(DALPESSOAL.Falta.Columns.Descr) Is DBNull.Value Then DescrFalta = Lin(DALPESSOAL.Falta.Columns.Descr)

                'Pesquisa a falta de forma a perceber se esta foi apagada
                If DataFalta = "--" Then
                    ' For a deleted absence the stored key goes in the third argument, the
                    ' justified slot; the unjustified function uses the fourth.
                    Dim Infos As List(Of String) = New FaltasService().GetInfoFaltaApagadaComVencimento(PKPessoal, 0, VencimentoBaseFaltaPK, 0, 0, 0, 0)
                    ' Infos must hold at least three entries. A blank first entry keeps the
                    ' placeholders; otherwise the recovered date gets a trailing asterisk and the
                    ' description quotes the third entry.
                    If Trim(Infos(0)) <> "" Then
                        DataFalta = Infos(0) & " *"
                        DescrFalta = Infos(1) & " (Falta Apagada » " & Infos(2) & ")"
                    End If
                End If

                ' Hours come from the stored TemposHoras column, not recomputed, so later edits to
                ' the absence do not change them here.
                VFD.Add(New DALDTOs.DTOVencimentoFaltasDescontar(VencimentoBaseFaltaPK, PKVencimento,
                                                                 Lin("FK_FaltaFuncionario"), DataFalta, DescrFalta,
                                                                 Lin("TemposHoras"), True, -1, False, 0))
            Next
        End If

        ' In the stored branch the overflow list is always returned empty.
        Return Tuple.Create(VFD, VFD_FF_ANTERIOR)
    End Function

    ''' <summary>
    ''' Same contract as the justified version, but the candidate types come from
    ''' DaListaFaltasDescontamVencBaseInjust. Types that count only working days are filtered by
    ''' weekday and holiday before a row can use up the 30-day cap.
    ''' </summary>
    Public Function CalculaFaltasDescontaVencimento_Injustificadas(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Docente As Boolean, ByVal PKVencimento As Integer,
                                                                   ByVal Ano As Integer, ByVal Mes As Integer,
                                                                   ByVal DescontaSS As Boolean, ByVal IDVencimentoOpcional As Integer) As Tuple(Of List(Of DALDTOs.DTOVencimentoFaltasDescontar), List(Of DALDTOs.DTOVencimentoFaltasDescontar))
        Dim VFD As New List(Of DALDTOs.DTOVencimentoFaltasDescontar) 'Vencimento Faltas a Descontar
        ' Overflow result, empty unless the live branch finds a counted day-31 row after 30
        ' counted rows.
        Dim VFD_FF_ANTERIOR As New List(Of DALDTOs.DTOVencimentoFaltasDescontar)
        Dim UtilServiceGlob As New UtilService
        Dim VencimentosUtilService As New UtilVencimentosService

        ' Same split as the justified version: live rows from FaltasFuncionario when no pay record
        ' exists, saved rows otherwise.
        If PKVencimento = 0 Then ' não ainda não há PKVencimento para obter as Faltas a Descontar (foi buscar de FaltasFuncionario)
            ' Months above 12 give two empty lists without querying.
            If Mes > 12 Then Return Tuple.Create(VFD, VFD_FF_ANTERIOR)

            '################################################################################################
            '**OBTEM DATA INICIO E FIM
            '################################################################################################

            Dim DataInicio As String = ""
            Dim DataFim As String = ""
            Dim sMes As String = Mes
            ' Zero-pads months below 10 so the date text stays dd-MM-yyyy.
            If Mes < 10 Then sMes = "0" & Mes

            ' Same window as the justified version: from the first day four months back up to the
            ' last day of the previous month.
            DataInicio = DateAdd(DateInterval.Month, -4, UtilService.CDateMinha("01-" & sMes & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
            ' Style 105 in the query expects exactly this dd-MM-yyyy text.
            DataFim = DateAdd(DateInterval.Day, -1, UtilService.CDateMinha("01-" & sMes & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)

            '################################################################################################
            '**OBTER PKVENCIMENTO PARA ÚLTIMO DIA DO MÊS
            '################################################################################################

            Dim PKVencimentoOutraFF As Integer = VencimentosUtilService.DaPKVencimento(IDEscola, PKPessoal, Ano, Mes)

            '################################################################################################
            '**OBTER LISTA  DE FALTAS INJUSTIFICADAS A DESCONTAR
            '################################################################################################


            'Lista de Faltas a Descontar
            Dim ListaIDFaltasDescontar As String = DaListaFaltasDescontamVencBaseInjust(DescontaSS)

            'Query Faltas a Descontar
            Dim SqlFaltasDescontarVenc As String = DALPESSOAL.DB.Select(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario,
                                                             DALPESSOAL.FaltasFuncionario.Columns.Data_Falta,
                                                             DALPESSOAL.FaltasFuncionario.Columns.Tempo,
                                                             DALPESSOAL.FaltasFuncionario.Columns.Horas,
                                                             DALPESSOAL.FaltasFuncionario.Columns.MeioDia,
                                                             DALPESSOAL.Falta.Columns.Descr,
                                                             DALPESSOAL.Falta.Columns.Pk_Falta) _
                                       .From(DALPESSOAL.FaltasFuncionario.Schema) _
                                       .InnerJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn) _
                                       .BuildSqlStatement()
            ' Pk_Falta is selected here, unlike the justified query, because each row's absence
            ' type decides the working-day rule below. The type list is again spliced after IN
            ' with its own parentheses.
            SqlFaltasDescontarVenc &= "WHERE  (" & DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND " &
                                                "(" & DALPESSOAL.FaltasFuncionario.Columns.Id_Falta & " IN " & ListaIDFaltasDescontar & ") AND " &
                                                      "(" & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) "

            ' Eligibility by pay record follows the same three cases as the justified query.
            If PKVencimentoOutraFF <> 0 Then
                SqlFaltasDescontarVenc &= " AND (" & DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento & " IN (0, @PKVencimentoOutraFF)) "
            ElseIf IDVencimentoOpcional < -1 Then
                ' Reached only for values below -1, sent negated back to a positive id through the
                ' parameter.
                SqlFaltasDescontarVenc &= " AND (" & DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento & " = @IdVencimentoOpcional) "
            Else
                SqlFaltasDescontarVenc &= " AND (" & DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
            End If
            ' Ascending order lets the cap keep the earliest counted absences.
            SqlFaltasDescontarVenc &= "ORDER BY " & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " ASC"


            'Execução da Query
            Dim DsFaltasDescontarVenc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SqlFaltasDescontarVenc, SQL.Parameter(Of Integer)("PKPessoal", PKPessoal), _
                                                                                                                                              SQL.Parameter(Of Integer)("PKVencimentoOutraFF", PKVencimentoOutraFF), _
                                                                                                                                              SQL.Parameter(Of String)("DataInicio", DataInicio), _
                                                                                                                                              SQL.Parameter(Of String)("DataFim", DataFim), _
                                                                                                                                              SQL.Parameter(Of Integer)("IDVencimentoOpcional", IDVencimentoOpcional * -1))

            '################################################################################################
            '**PREENCHER LISTA DE FALTAS INJUSTIFICADAS A DESCONTAR
            ' ->MAXIMO 30 DIAS
            '################################################################################################
            Dim iTempoDias As Integer = 0
            ' Caches FaltaDeDiasUteis per absence type, so FaltasService is asked once per
            ' distinct Pk_Falta rather than once per row.
            Dim DictFaltasDeDiasUteis As New Dictionary(Of Integer, Boolean)
            For Each row As DataRow In DsFaltasDescontarVenc.Rows

                Dim TempoHoras As Double = 0
                Dim DataFalta As Date = DataRows.Try(Of Date)(row, DALPESSOAL.FaltasFuncionario.Columns.Data_Falta, New Date(1900, 1, 1)).Date
                ' A missing type key becomes 0, which is then cached and looked up like any other
                ' type.
                Dim FaltaPK As Integer = DataRows.Try(row, DALPESSOAL.Falta.Columns.Pk_Falta, 0)

                If Not DictFaltasDeDiasUteis.ContainsKey(FaltaPK) Then DictFaltasDeDiasUteis.Add(FaltaPK, New FaltasService().FaltaDeDiasUteis(FaltaPK))

                Dim FaltaDiaUtil = DictFaltasDeDiasUteis(FaltaPK)
                ' Types not restricted to working days are always counted.
                Dim datafaltadescontar As Boolean = Not FaltaDiaUtil
                If Not datafaltadescontar Then 'Grupo de faltas para d dias uteis (DE)
                    ' Working-day types count only on Monday to Friday dates that CheckFeriado
                    ' does not flag. Because And does not short-circuit, CheckFeriado is called
                    ' even for weekend dates. It always receives the pay year Ano, also for window
                    ' dates in the previous year.
                    datafaltadescontar = Not (DataFalta.DayOfWeek = DayOfWeek.Saturday) And _
                                         Not (DataFalta.DayOfWeek = DayOfWeek.Sunday) And _
                                         Not New TabelasGeraisService().CheckFeriado(DataFalta, Ano)
                End If

                'MÁXIMO 30 DIAS COMO LIMITE,
                'EXCECAO CASO DO DIA 31 SER UTIL PARA DIA UTIL (DE)

                If iTempoDias >= 30 Then
                    ' The cap is tested before the working-day decision, so after 30 counted rows
                    ' the next row always ends the loop. It joins the overflow only if dated day
                    ' 31 and itself counted. Hours are summed only further down, so that entry
                    ' carries TempoHoras 0.
                    If (iTempoDias = 30 AndAlso DataFalta.Day = 31) AndAlso datafaltadescontar Then
                        VFD_FF_ANTERIOR.Add(New DALDTOs.DTOVencimentoFaltasDescontar(0, PKVencimento, row(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario), _
                                                                                                                    DataFalta.To_ddmmyyyy_ZeroPadded, _
                                                                                                                    row(DALPESSOAL.Falta.Columns.Descr), _
                                                                                                                    TempoHoras, _
                                                                                                                    True, _
                                                                                                                    -1, _
                                                                                                                    False, _
                                                                                                                    0))
                    End If

                    ' Rows after the cap are discarded whatever their type or date.
                    Exit For
                End If

                ' Uncounted rows neither advance iTempoDias nor enter either list, so weekend or
                ' holiday absences of working-day types do not use up the cap.
                If datafaltadescontar Then

                    iTempoDias += 1

                    ' Hours follow the justified rule: Tempo for teachers, otherwise Horas plus
                    ' the half-day allowance, with nulls adding nothing.
                    If Docente Then
                        If Not row(DALPESSOAL.FaltasFuncionario.Columns.Tempo) Is DBNull.Value Then
                            TempoHoras += CInt(row(DALPESSOAL.FaltasFuncionario.Columns.Tempo))
                        End If
                    Else
                        If Not row(DALPESSOAL.FaltasFuncionario.Columns.Horas) Is DBNull.Value Then
                            TempoHoras += CInt(row(DALPESSOAL.FaltasFuncionario.Columns.Horas))
                        End If

                        If Not row(DALPESSOAL.FaltasFuncionario.Columns.MeioDia) Is DBNull.Value Then
                            ' A true MeioDia adds the yearly half-day hours from
                            ' GetHorasMeiosDias.
                            If row(DALPESSOAL.FaltasFuncionario.Columns.MeioDia) Then
                                TempoHoras += GetHorasMeiosDias(Ano)
                            End If
                        End If
                    End If

                    ' Key 0 marks a row not yet stored against any pay record.
                    VFD.Add(New DALDTOs.DTOVencimentoFaltasDescontar(0, PKVencimento, row(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario), _
                                                                                           DataFalta.To_ddmmyyyy_ZeroPadded, _
                                                                                           row(DALPESSOAL.Falta.Columns.Descr), _
                                                                                           TempoHoras, _
                                                                                           True, _
                                                                                           -1, _
                                                                                           False, _
                                                                                           0))

                End If
            Next

            '################################################################################################
            '**CHECK SE ALGUM PK PASSOU UMA FALTA PARA A FrmFaltasJustificadas
            '################################################################################################
            CheckPKFaltasFuncionariosPassarTemposDias(VFD, Ano)

        Else 'já há pk vencimento para obter faltas a descontar (foi buscar a tabela vencimentos_Faltasinjustificada)
            '################################################################################################
            '**OBTEM QUERY
            '################################################################################################
            Dim DsFaltasDescontarVenc As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.VencimentosBaseFaltasInjustificada.Columns.Pk_VencimentoBaseFaltaInjustificada,
                                                             DALPESSOAL.VencimentosBaseFaltasInjustificada.Columns.Fk_FaltaFuncionario,
                                                             DALPESSOAL.VencimentosBaseFaltasInjustificada.Columns.TemposHoras,
                                                             DALPESSOAL.FaltasFuncionario.Columns.Data_Falta,
                                                             DALPESSOAL.Falta.Columns.Descr) _
                                                .From(DALPESSOAL.VencimentosBaseFaltasInjustificada.Schema) _
                                                .LeftOuterJoin(DALPESSOAL.FaltasFuncionario.Pk_FaltaFuncionarioColumn, DALPESSOAL.VencimentosBaseFaltasInjustificada.Fk_FaltaFuncionarioColumn) _
                                                .LeftOuterJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn) _
                                                .Where(DALPESSOAL.VencimentosBaseFaltasInjustificada.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                                                .OrderDesc(DALPESSOAL.FaltasFuncionario.Columns.Data_Falta) _
                                                .ExecuteDataSet

            '################################################################################################
            '**PREENCHER LISTA
            '################################################################################################

            For Each Lin As DataRow In DsFaltasDescontarVenc.Tables(0).Rows
                ' Saved rows with a deleted FaltasFuncionario record come back with null date and
                ' description and keep these placeholders.
                Dim DataFalta As String = "--"
                Dim DescrFalta As String = "« Falta Apagada »"
                ' Stored key, 0 if missing; it is both the DTO key and the deleted-absence lookup
                ' key.
                Dim VencimentoBaseFaltaPK As Integer = DataRows.Try(Lin, "Pk_VencimentoBaseFaltaInjustificada", 0)

                If Not Lin(DALPESSOAL.FaltasFuncionario.Columns.Data_Falta) Is DBNull.Value Then DataFalta = UtilService.CDateMinha(Lin(DALPESSOAL.FaltasFuncionario.Columns.Data_Falta)).To_ddmmyyyy_ZeroPadded
                If Not Lin(DALPESSOAL.Falta.Columns.Descr) Is DBNull.Value Then DescrFalta = Lin(DALPESSOAL.Falta.Columns.Descr)

                'Pesquisa a falta de forma a perceber se esta foi apagada
                If DataFalta = "--" Then
                    ' The stored key goes in the fourth argument, the unjustified slot, where the
                    ' justified version uses the third.
                    Dim Infos As List(Of String) = New FaltasService().GetInfoFaltaApagadaComVencimento(PKPessoal, 0, 0, VencimentoBaseFaltaPK, 0, 0, 0)
                    ' A blank first entry keeps the placeholders; otherwise the date is marked
                    ' with an asterisk and the description names the deleted absence.
                    If Trim(Infos(0)) <> "" Then
                        DataFalta = Infos(0) & " *"
                        DescrFalta = Infos(1) & " (Falta Apagada » " & Infos(2) & ")"
                    End If
                End If

                ' Hours are the saved TemposHoras value, and these rows stay in the stored
                ' descending date order.
                VFD.Add(New DALDTOs.DTOVencimentoFaltasDescontar(VencimentoBaseFaltaPK, PKVencimento,
                                                                 Lin("FK_FaltaFuncionario"), DataFalta, DescrFalta,
                                                                 Lin("TemposHoras"), True, -1, False, 0))
            Next

        End If

        ' Either branch returns both lists; the overflow list can be non-empty only from the live
        ' branch.
        Return Tuple.Create(VFD, VFD_FF_ANTERIOR)
    End Function

End Class
End Namespace
