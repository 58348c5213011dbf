' Five private checks over staff and service-time data that each return a list of
' DTOValidadorPessoalDadosFunc entries to report, and an empty list when nothing is flagged. Every
' check builds its SQL as one string from the DAL table and column names, runs it through SQL.Q
' with no parameters, and maps each result row to id, process number, name, teacher flag and a
' detail text. The checks share no state and can run in any order. Where Docente is read, a person
' counts as a teacher only when the trimmed value is exactly "S". Only the school-code check also
' calls an outside service, RedeEscolarManager.
Option Explicit On
Option Strict On

Imports IgefeLIB.Services
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal

  Partial Public Class ValidadorPessoalService

#Region "MECCAO"

    ''' <summary>
    ''' Flags active, non-deleted staff whose health-system number, trimmed, is shorter than 9
    ''' characters. Length is the only test, so a null or empty value is flagged (length 0),
    ''' "12345678" is flagged (8), and any 9-character value passes, digits or not.
    ''' </summary>
    Private Function Check_NumSNSInvalido(IDEscola As Integer) As List(Of DTOValidadorPessoalDadosFunc)
      Dim lRes As New List(Of DTOValidadorPessoalDadosFunc)
      Dim Util As New GLOBAL_.UtilService

      Dim StrSQL As String

      ' ISNULL turns a missing number into '', so such rows reach the length test instead of being
      ' skipped.
      StrSQL = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                       & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                       & "ISNULL(" & DALPESSOAL.Pessoal.NumeroBeneficiarioSistSaudeColumn.QualifiedName & ", '') AS NumSNS "
      StrSQL &= "FROM " & DALPESSOAL.Tables.Pessoal & "  "
      StrSQL &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "

      ' The GROUP BY repeats the same ISNULL expression as the select list and folds
      ' exact-duplicate rows into one.
      StrSQL &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
             & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
             & "ISNULL(" & DALPESSOAL.Pessoal.NumeroBeneficiarioSistSaudeColumn.QualifiedName & ", '')  "

      StrSQL &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

      Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSQL, SQL.EmptyParam)

      For Each Row As DataRow In dt.Rows
        Dim IdFunc As Integer = 0
        Dim NumProc As Integer = 0
        Dim Nome As String = ""
        Dim isDocente As Boolean = False

        ' A null column falls back to 0 or "", so a row is still reported even when it has gaps.
        If Row("Pk_Pessoal") IsNot DBNull.Value Then IdFunc = CType(Row("Pk_Pessoal"), Integer)
        If Row("Numproc") IsNot DBNull.Value Then NumProc = CType(Row("Numproc"), Integer)
        If Row("Nome") IsNot DBNull.Value Then Nome = CType(Row("Nome"), String)
        If Not Row("Docente") Is DBNull.Value Then
          If Trim(CType(Row("Docente"), String)) = "S" Then isDocente = True
        End If

        Dim NumSNS As String = Trim(CType(DataRows.Try(Of String)(Row, "NumSNS", ""), String))

        ' The detail text is the trimmed number itself, so the report shows what is wrong with it.
        If Len(NumSNS) < 9 Then
          lRes.Add(New DTOValidadorPessoalDadosFunc(IdFunc, NumProc, Nome, isDocente, NumSNS))
        End If

      Next

      Return lRes
    End Function

    ''' <summary>
    ''' Flags service-time records whose absence deducts days (DescontarDias &gt; 0) although that
    ''' absence type is not set up to discount service time. Only active, non-deleted staff and
    ''' records starting on or after the fixed date in the WHERE clause are checked. The result has
    ''' one entry per person and year.
    ''' </summary>
    Private Function Check_FaltasTempoServicoInvalidas() As List(Of DTOValidadorPessoalDadosFunc)
      Dim lRes As New List(Of DTOValidadorPessoalDadosFunc)
      Dim Util As New GLOBAL_.UtilService

      Dim StrSQL As String

      ' This query is never run alone: it becomes the NOT IN subquery below. It gives every
      ' absence code with at least one of the seven deduction flags set.
      StrSQL = "SELECT " & FaltasDescontaTempoServico.Columns.Fk_Falta & " FROM " & Tables.FaltasDescontaTempoServico & " "
      StrSQL &= "WHERE (" & FaltasDescontaTempoServico.Columns.Antig30Mais & " <> 0) OR "
      StrSQL &= "(" & FaltasDescontaTempoServico.Columns.AntigTotal & " <> 0) OR "
      StrSQL &= "(" & FaltasDescontaTempoServico.Columns.Prog30Mais & " <> 0) OR "
      StrSQL &= "(" & FaltasDescontaTempoServico.Columns.ProgTotal & " <> 0) OR "
      StrSQL &= "(" & FaltasDescontaTempoServico.Columns.AposentTotal & " <> 0) OR "
      StrSQL &= "(" & FaltasDescontaTempoServico.Columns.Conc30Mais & " <> 0) OR "
      StrSQL &= "(" & FaltasDescontaTempoServico.Columns.ConcTotal & " <> 0) "

      Dim StrSQL2 As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " _
                            & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & PessoalTempoServico.AnoColumn.QualifiedName & ", " & PessoalTempoServico.AnoDescricaoColumn.QualifiedName & " "
      StrSQL2 &= "FROM " & Tables.PessoalTempoServico & " INNER JOIN " & Tables.Pessoal & " ON " & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
      StrSQL2 &= "INNER JOIN " & Tables.PessoalTempoServicoFalta & " ON " & Tables.PessoalTempoServico & "." & PessoalTempoServico.Columns.Pk_PessoalTempoServico & " = " & Tables.PessoalTempoServicoFalta & "." & PessoalTempoServicoFalta.Columns.Fk_PessoalTempoServico & " "
      ' CONVERT style 105 reads the literal as dd-mm-yyyy, so the day and month order in the
      ' string matters.
      StrSQL2 &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" _
              & PessoalTempoServico.Columns.DataInicio & " >= CONVERT(DATETIME,'01-09-2011',105)) AND (" & PessoalTempoServicoFalta.Columns.Fk_Falta & " NOT IN (" & StrSQL & ")) AND (" _
              & PessoalTempoServicoFalta.Columns.DescontarDias & " > 0) "
      StrSQL2 &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " _
                            & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & PessoalTempoServico.AnoColumn.QualifiedName & ", " & PessoalTempoServico.AnoDescricaoColumn.QualifiedName & " "
      StrSQL2 &= "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

      Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSQL2, SQL.EmptyParam)

      For Each Row As DataRow In dt.Rows
        Dim IDFunc As Integer = 0
        Dim Nome As String = ""
        Dim NumProc As Integer = 0
        Dim Docente As Boolean = False

        If Not Row("Pk_Pessoal") Is DBNull.Value Then IDFunc = CType(Row("Pk_Pessoal"), Integer)
        If Not Row("Numproc") Is DBNull.Value Then NumProc = CType(Row("Numproc"), Integer)
        If Not Row("Nome") Is DBNull.Value Then Nome = CType(Row("Nome"), String)
        If Not Row("Docente") Is DBNull.Value Then If Trim(CType(Row("Docente"), String)) = "S" Then Docente = True
        ' Non-teachers are labelled by Ano (default "0"), and teachers by the school-year text in
        ' AnoDescricao (default ""). For example, a non-teacher row with Ano 2015 gives "Registo
        ' do ano: 2015".
        Dim Ano As String = DataRows.Try(Of String)(Row, "Ano", "0")
        If Docente Then Ano = DataRows.Try(Of String)(Row, "AnoDescricao", "")

        lRes.Add(New DTOValidadorPessoalDadosFunc(IDFunc, NumProc, Nome, Docente, "Registo do ano: " & Ano & ""))
      Next

      Return lRes
    End Function

    ''' <summary>
    ''' Adds up Antiguidade days per person, year and school, and flags totals above 366 for years
    ''' from 2004 on. There is no active or deleted filter here, unlike the other staff checks.
    ''' </summary>
    Private Function Check_TempoServicoSuperior366Dias() As List(Of DTOValidadorPessoalDadosFunc)
      Dim lRes As New List(Of DTOValidadorPessoalDadosFunc)

      Dim StrSQL As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " _
                           & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & PessoalTempoServico.AnoColumn.QualifiedName & ", "
      StrSQL &= "SUM(" & PessoalTempoServico.AntiguidadeColumn.QualifiedName & ") AS Total "
      StrSQL &= "FROM " & Tables.PessoalTempoServico & " INNER JOIN "
      StrSQL &= Tables.Pessoal & " ON " & PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
      StrSQL &= "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " _
                            & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & PessoalTempoServico.AnoColumn.QualifiedName & " "
      ' Escola is added to the grouping, so days are summed per school. Two records of 200 days at
      ' one school give 400 and are flagged. 200 days at each of two schools are not, and one
      ' person can appear once per school.
      StrSQL &= ", " & PessoalTempoServico.EscolaColumn.QualifiedName & " "
      ' The year filter sits in HAVING, which works because Ano is one of the grouped columns.
      StrSQL &= "HAVING (SUM(" & PessoalTempoServico.AntiguidadeColumn.QualifiedName & ") > 366) AND (" & PessoalTempoServico.AnoColumn.QualifiedName & " >= 2004) "
      StrSQL &= "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

      Dim dt As DataTable
      dt = SQL.Q(MilaLia.Core.Shared.BdItem.Galmelio, StrSQL, SQL.EmptyParam)

      For Each Row As DataRow In dt.Rows
        ' The detail joins the year label and the total, for example "2015/16 (400 dias)".
        Dim Ano As String = DataRows.Try(Of String)(Row, "AnoDescricao", "") & " (" & Math.Round(CDec(DataRows.Try(Of Integer)(Row, "Total", 0)), 2) & " dias)"
        lRes.Add(New DTOValidadorPessoalDadosFunc(DataRows.Try(Of Integer)(Row, "PK_Pessoal", 0), DataRows.Try(Of Integer)(Row, "NUMPROC", 0), DataRows.Try(Of String)(Row, "Nome", ""), If(Trim(DataRows.Try(Of String)(Row, "Docente", "")) = "S", True, False), Ano))
      Next

      Return lRes
    End Function

    ''' <summary>
    ''' Reports school names whose ministry school code is missing or unrecognised, in two passes.
    ''' Entries carry 0 for id and process number and put the school name where a person's name
    ''' would go. Codes of exactly 3 characters fall into neither pass and are never reported.
    ''' </summary>
    Private Function Check_TempoServicoSemCodigoEscola() As List(Of DTOValidadorPessoalDadosFunc)
      Dim lRes As New List(Of DTOValidadorPessoalDadosFunc)
      Dim Util As New GLOBAL_.UtilService

      Dim StrSQL As String

      StrSQL = "SELECT " & PessoalTempoServico.EscolaColumn.QualifiedName & " "
      StrSQL &= "FROM " & Tables.PessoalTempoServico & " INNER JOIN "
      StrSQL &= Tables.Pessoal & " ON " & PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
      ' Pass one: a code that is null, empty or shorter than 3 characters, for active, non-deleted
      ' staff. The result has one row per school name.
      StrSQL &= "WHERE LEN(ISNULL(" & PessoalTempoServico.CodigoEscolaMEColumn.QualifiedName & ",'')) < 3 "
      StrSQL &= "AND (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) "
      StrSQL &= "AND (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ",0) = 0) "
      StrSQL &= "GROUP BY " & PessoalTempoServico.EscolaColumn.QualifiedName & " "
      StrSQL &= "ORDER BY " & PessoalTempoServico.EscolaColumn.QualifiedName & " "

      Dim dt As DataTable
      dt = SQL.Q(MilaLia.Core.Shared.BdItem.Galmelio, StrSQL, SQL.EmptyParam)

      For Each Row As DataRow In dt.Rows

        lRes.Add(New DTOValidadorPessoalDadosFunc(0, 0, DataRows.Try(Of String)(Row, "Escola", ""), False, ""))

      Next

      ' Pass two, the service call and its query, runs inside a Try whose Catch does nothing. Any
      ' exception ends the method with the pass-one entries plus whatever pass two had already
      ' added.
      Try
        Dim serv As New RedeEscolarManager
        ' The list of organic units is fetched once here and then matched against every code read
        ' below.
        Dim resp = serv.ConsultaUnidadesOrganicasDetalhado(True, "", 0)
        ' With no answer from the service, only the pass-one results are returned.
        If resp Is Nothing Then Return lRes
        StrSQL = "SELECT " & PessoalTempoServico.EscolaColumn.QualifiedName & ", " & PessoalTempoServico.CodigoEscolaMEColumn.QualifiedName & " "
        StrSQL &= "FROM " & Tables.PessoalTempoServico & " INNER JOIN "
        StrSQL &= Tables.Pessoal & " ON " & PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        StrSQL &= "WHERE LEN(ISNULL(" & PessoalTempoServico.CodigoEscolaMEColumn.QualifiedName & ",'')) > 3 "
        ' Pass two reads codes longer than 3 characters and leaves out the value '999999'.
        StrSQL &= "AND (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND (ISNULL(" & PessoalTempoServico.CodigoEscolaMEColumn.QualifiedName & ",'') <> '999999') "
        StrSQL &= "AND (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ",0) = 0) "
        StrSQL &= "GROUP BY " & PessoalTempoServico.EscolaColumn.QualifiedName & ", " & PessoalTempoServico.CodigoEscolaMEColumn.QualifiedName & " "
        StrSQL &= "ORDER BY " & PessoalTempoServico.EscolaColumn.QualifiedName & " "

        dt = SQL.Q(MilaLia.Core.Shared.BdItem.Galmelio, StrSQL, SQL.EmptyParam)

        For Each Row As DataRow In dt.Rows
          Dim CodigoME As String = DataRows.Try(Of String)(Row, "CodigoEscolaME", "0")

          ' A non-numeric code such as "A12345" is reported straight away, with the code as the
          ' detail text. A numeric code goes on to the lookup.
          If Not IsNumeric(CodigoME) Then
            lRes.Add(New DTOValidadorPessoalDadosFunc(0, 0, DataRows.Try(Of String)(Row, "Escola", ""), False, CodigoME))
          Else
            ' A numeric code is reported only when no unit from the service has it as
            ' Identificador or as CodigoGIL. Matching is plain string equality on the code as
            ' stored.
            If resp.Exists(Function(fltr) fltr.Identificador = CodigoME) = False AndAlso resp.Exists(Function(fltr) fltr.CodigoGIL = CodigoME) = False Then
              lRes.Add(New DTOValidadorPessoalDadosFunc(0, 0, DataRows.Try(Of String)(Row, "Escola", ""), False, CodigoME))
            End If
          End If
        Next

      Catch ex As Exception

      End Try


      Return lRes
    End Function

    ''' <summary>
    ''' Flags active, non-deleted staff whose funding-source hours, added up, exceed their
    ''' full-schedule hours, over the service-time records of the given year.
    ''' </summary>
    Private Function Check_HorarioMaiorHCompleto(IDEscola As Integer, Ano As Integer) As List(Of DTOValidadorPessoalDadosFunc)
      Dim lRes As New List(Of DTOValidadorPessoalDadosFunc)
      Dim Util As New GLOBAL_.UtilService

      Dim AnosList As String = ""

      ' The year label set depends on the current month. For Ano 2015, January to August gives
      ' ('2015','2015/16'), and September to December gives ('2015','2014/15'). The two-digit part
      ' is characters 3-4 of the year, so Mid("2016",3,2) is "16".
      Select Case Date.Now.Month
        Case 1, 2, 3, 4, 5, 6, 7, 8
          AnosList = "('" & Ano & "', '" & Ano & "/" & Mid(CStr(Ano + 1), 3, 2) & "')"
        Case Else
          AnosList = "('" & Ano & "','" & Ano - 1 & "/" & Mid(CStr(Ano), 3, 2) & "')"
      End Select

      ' Each MAX is taken on its own over the person's records, so the four values can come from
      ' different records of the year.
      Dim StrSQL As String = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                            & "MAX(" & DALPESSOAL.Tables.PessoalTempoServico & "." & DALPESSOAL.PessoalTempoServico.Columns.HorarioFonteFinanc111 & ") AS FF111, " _
                            & "MAX(" & DALPESSOAL.Tables.PessoalTempoServico & "." & DALPESSOAL.PessoalTempoServico.Columns.HorarioFonteFinanc242 & ") AS FF242, " _
                            & "MAX(" & DALPESSOAL.Tables.PessoalTempoServico & "." & DALPESSOAL.PessoalTempoServico.Columns.HorarioFonteFinanc123 & ") AS FF123, " _
                            & "MAX(" & DALPESSOAL.Tables.PessoalTempoServico & "." & DALPESSOAL.PessoalTempoServico.Columns.HorarioCompleto & ") AS HCompleto, " _
                            & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "
      StrSQL &= "FROM " & DALPESSOAL.Tables.PessoalTempoServico & " INNER JOIN "
      StrSQL &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.PessoalTempoServico & "." & DALPESSOAL.PessoalTempoServico.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
      ' AnosList is pasted into the IN clause as literal text, so its quotes and commas must stay
      ' as built above.
      StrSQL &= "WHERE (" & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & DALPESSOAL.Tables.PessoalTempoServico & "." & DALPESSOAL.PessoalTempoServico.Columns.AnoDescricao & " IN " & AnosList & ") "
      StrSQL &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                            & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "
      StrSQL &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome

      Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, StrSQL, SQL.EmptyParam)

      For Each Row As DataRow In dt.Rows
        Dim Horario111 As Integer = 0
        Dim Horario123 As Integer = 0
        Dim Horario242 As Integer = 0
        Dim HorarioCompleto As Integer = 0
        Dim IDFunc As Integer = 0
        Dim NomeFunc As String = ""
        Dim NumProcFunc As Integer = 0
        Dim isDocente As Boolean = False

        If Not Row("FF111") Is DBNull.Value Then Horario111 = CType(Row("FF111"), Integer)
        If Not Row("FF123") Is DBNull.Value Then Horario123 = CType(Row("FF123"), Integer)
        If Not Row("FF242") Is DBNull.Value Then Horario242 = CType(Row("FF242"), Integer)
        If Not Row("HCompleto") Is DBNull.Value Then HorarioCompleto = CType(Row("HCompleto"), Integer)
        If Not Row("Pk_Pessoal") Is DBNull.Value Then IDFunc = CType(Row("Pk_Pessoal"), Integer)
        If Not Row("Numproc") Is DBNull.Value Then NumProcFunc = CType(Row("Numproc"), Integer)
        If Not Row("Nome") Is DBNull.Value Then NomeFunc = CType(Row("Nome"), String)
        If Not Row("Docente") Is DBNull.Value Then
          If Trim(CType(Row("Docente"), String)) = "S" Then isDocente = True
        End If

        ' For example, 14 + 10 + 0 gives 24. Against a full schedule of 22 it is flagged as
        ' "Horário Total : 24", while 10 + 8 + 0 = 18 is not flagged.
        Dim TotalHorarios As Integer = Convert.ToInt32(Math.Round(CDec(Horario111 + Horario123 + Horario242), 2))

        ' Strictly greater: a total equal to the full schedule passes, and a null full schedule
        ' counts as 0, so any hours at all are then flagged.
        If TotalHorarios > Math.Round(CDec(HorarioCompleto), 2) Then
          lRes.Add(New DTOValidadorPessoalDadosFunc(IDFunc, NumProcFunc, NomeFunc, isDocente, "Horário Total : " & TotalHorarios & ""))
        End If
      Next

      Return lRes
    End Function

#End Region

  End Class

End Namespace
