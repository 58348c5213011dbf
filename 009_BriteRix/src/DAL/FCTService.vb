' Reads attendance and supervision records for work placements (FCT) and final projects (PAP) and
' turns them into totals, lists and display tables. The totalling methods build SQL text over the
' join of MatriculaAlunoFCT with MatriculaAlunoAssiduidadeFCT or SumarioOrientadorAluno and run it
' through UtilService.GetDataSet on the SubSonicProvider connection. The attendance maps call
' those totals once per student and pack the results into DataTables. Other table builders reshape
' DTO lists from TurmaWebService and EmpresaService into named columns. Schedule, enrolment and
' dossier methods use SubSonic's query builder and record classes directly. No state is kept
' between calls; each method creates the service objects it needs.
Imports System.Linq
Imports SubSonic
Imports System.Collections.Generic
Imports BriteRix.DAL
Imports BriteRix.DALDTOs
Imports BriteRix.DALIMAGENS
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class FCTService
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Gives one student's total attended hours in one turma over an inclusive date range, rounded
    ''' to 2 decimals. Rows marked Faltou are left out, and the result is 0 when no rows match.
    ''' </summary>
    Public Function DaTotalHorasFrequentadasFCTAluno(IDAluno As Integer, IDTurma As Integer, DataInicio As Date, DataFim As Date) As Double
        Dim QueryX As String
        Dim myTableX As DataSet
        Dim MyUtilService As New UtilService
        QueryX = ""
        ' SUM over zero rows yields NULL, so the CASE turns that into 0 and the query always
        ' returns exactly one row.
        QueryX = "SELECT " & _
        "CASE WHEN (SUM(" & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Horas & ") IS NULL) THEN 0 ELSE SUM(" & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Horas & ") " & _
        "END " & _
        "AS Total "
        QueryX = QueryX & "FROM " & Tables.MatriculaAlunoFCT & " INNER JOIN " & Tables.MatriculaAlunoAssiduidadeFCT & " " & _
                   "ON " & Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " = " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Fk_MatriculaAlunoFCT & " "

        ' The WHERE columns are not prefixed with a table name, so each name must exist in only
        ' one of the two joined tables. Faltou = 0 keeps only the days the student attended.
        QueryX = QueryX & "Where(" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & MatriculaAlunoFCT.Columns.Fk_Aluno & " = " & IDAluno & ") " & _
                        "AND (" & MatriculaAlunoAssiduidadeFCT.Columns.Faltou & " = 0) "
        ' Each bound is sent as day-month-year text and read back by SQL Server style 105, which
        ' parses that same order, so the result does not depend on the server's date format. The
        ' time part is dropped, so both bounds are midnight values, and BETWEEN includes both
        ' ends.
        QueryX = QueryX & "AND (" & MatriculaAlunoAssiduidadeFCT.Columns.Data & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "


        myTableX = MyUtilService.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, QueryX)

        ' Both checks return 0 when the query yields no row or a NULL, before CDbl is applied to
        ' the value.
        If myTableX.Tables(0).Rows.Count = 0 Then Return 0
        If myTableX.Tables(0).Rows(0)(0) Is DBNull.Value Then Return 0

        ' The sum is rounded to two decimals, so a total of 12.345 hours is returned as 12.34 or
        ' 12.35 depending on Math.Round's banker's rounding.
        Return Math.Round(CDbl(myTableX.Tables(0).Rows(0)(0)), 2)
    End Function
    ''' <summary>
    ''' Same total as the single-turma overload, except the student's hours may come from any turma
    ''' in a list.
    ''' </summary>
    Public Function DaTotalHorasFrequentadasFCTAluno(IDAluno As Integer, ListaTurmas As String, DataInicio As Date, DataFim As Date) As Double
        Dim QueryX As String
        Dim myTableX As DataSet
        Dim MyUtilService As New UtilService
        Dim ListaTurmasSegura As String = ""
        If ListaTurmas IsNot Nothing Then
            For Each caracter As Char In ListaTurmas
                ' Only digits, commas, parentheses and spaces are copied, and every other
                ' character is dropped. The IN clause adds no brackets of its own, so ListaTurmas
                ' must already be in parentheses: "(3, 7)" passes through unchanged, but "3,7"
                ' produces "IN 3,7".
                If (caracter >= "0"c AndAlso caracter <= "9"c) OrElse caracter = ","c OrElse caracter = "("c OrElse caracter = ")"c OrElse caracter = " "c Then ListaTurmasSegura &= caracter
            Next
        End If
        QueryX = ""
        QueryX = "SELECT " & _
        "CASE WHEN (SUM(" & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Horas & ") IS NULL) THEN 0 ELSE SUM(" & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Horas & ") " & _
        "END " & _
        "AS Total "
        QueryX = QueryX & "FROM " & Tables.MatriculaAlunoFCT & " INNER JOIN " & Tables.MatriculaAlunoAssiduidadeFCT & " " & _
                   "ON " & Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " = " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Fk_MatriculaAlunoFCT & " "

        QueryX = QueryX & "Where(" & MatriculaAlunoFCT.Columns.Fk_Turma & " IN " & ListaTurmasSegura & ") AND (" & MatriculaAlunoFCT.Columns.Fk_Aluno & " = " & IDAluno & ") " & _
                        "AND (" & MatriculaAlunoAssiduidadeFCT.Columns.Faltou & " = 0) "
        QueryX = QueryX & "AND (" & MatriculaAlunoAssiduidadeFCT.Columns.Data & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "


        myTableX = MyUtilService.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, QueryX)

        If myTableX.Tables(0).Rows.Count = 0 Then Return 0
        If myTableX.Tables(0).Rows(0)(0) Is DBNull.Value Then Return 0

        Return Math.Round(CDbl(myTableX.Tables(0).Rows(0)(0)), 2)
    End Function
    ''' <summary>
    ''' Returns one entry per attendance date in the given month, mapping the date to the hours
    ''' attended that day. Absences are excluded, and an empty dictionary is returned when nothing
    ''' matches.
    ''' </summary>
    Public Function DaTotalHorasFrequentadasFCTAluno_MesAno(IDAluno As Integer, IDTurma As Integer, Ano As Integer, Mes As Integer) As Dictionary(Of Date, Double)
        Dim Resultado As New Dictionary(Of Date, Double)
        Dim QueryX As String
        Dim myTableX As DataSet
        Dim MyUtilService As New UtilService
        QueryX = ""
        Dim aux As Date
        Dim mydataROW As DataRow

        ' The date column is selected through CONVERT with style 105, so each row carries both the
        ' date and the total for that GROUP BY group.
        QueryX = "SELECT CONVERT(DATETIME," & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Data & ",105) AS Data, " & _
        "CASE WHEN (SUM(" & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Horas & ") IS NULL) THEN 0 ELSE SUM(" & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Horas & ") " & _
        "END " & _
        "AS Total "
        QueryX = QueryX & "FROM " & Tables.MatriculaAlunoFCT & " INNER JOIN " & Tables.MatriculaAlunoAssiduidadeFCT & " " & _
                   "ON " & Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " = " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Fk_MatriculaAlunoFCT & " "

        QueryX = QueryX & "Where(" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & MatriculaAlunoFCT.Columns.Fk_Aluno & " = " & IDAluno & ") " & _
                        "AND (" & MatriculaAlunoAssiduidadeFCT.Columns.Faltou & " = 0) "
        ' Matching the month uses YEAR and MONTH rather than a range, so Mes is expected to be 1
        ' to 12.
        QueryX = QueryX & "AND (YEAR(" & MatriculaAlunoAssiduidadeFCT.Columns.Data & ") = " & Ano & ") AND (MONTH(" & MatriculaAlunoAssiduidadeFCT.Columns.Data & ") = " & Mes & ") "
        ' Rows are grouped by the stored Data value, so each distinct value gives one summed
        ' Total.
        QueryX = QueryX & "GROUP BY " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Data & " "

        myTableX = MyUtilService.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, QueryX)

        For Each mydataROW In myTableX.Tables(0).Rows
            ' The value is turned into text and parsed back through UtilService.CDateMinha instead
            ' of being cast directly.
            aux = UtilService.CDateMinha(CStr(mydataROW("Data")))
            ' The key is the day part of the date. Dictionary.Add throws on a key that is already
            ' present, so this assumes no two groups fall on the same day.
            Resultado.Add(aux.Date, Math.Round(CDbl(mydataROW("Total")), 2))
        Next

        Return Resultado
    End Function
    ''' <summary>
    ''' Lists the distinct dates in a month on which any attendance row exists for the turma. Unlike
    ''' the per-student methods, it does not filter by student or by Faltou.
    ''' </summary>
    Public Function GetDiasFCTMesAno(IDTurma As Integer, Ano As Integer, Mes As Integer) As List(Of Date)
        Dim Resultado As New List(Of Date)
        Dim QueryX As String
        Dim myTableX As DataSet
        Dim MyUtilService As New UtilService
        QueryX = ""
        Dim aux As Date
        Dim mydataROW As DataRow

        QueryX = "SELECT CONVERT(DATETIME," & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Data & ",105) AS Data " & _
        ""
        QueryX = QueryX & "FROM " & Tables.MatriculaAlunoFCT & " INNER JOIN " & Tables.MatriculaAlunoAssiduidadeFCT & " " & _
                   "ON " & Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " = " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Fk_MatriculaAlunoFCT & " "

        ' Only the turma is filtered here, so a date appears even if every student was marked
        ' absent that day.
        QueryX = QueryX & "Where(" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") "
        QueryX = QueryX & "AND (YEAR(" & MatriculaAlunoAssiduidadeFCT.Columns.Data & ") = " & Ano & ") AND (MONTH(" & MatriculaAlunoAssiduidadeFCT.Columns.Data & ") = " & Mes & ") "
        QueryX = QueryX & "GROUP BY " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Data & " "

        myTableX = MyUtilService.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, QueryX)

        For Each mydataROW In myTableX.Tables(0).Rows
            aux = UtilService.CDateMinha(CStr(mydataROW("Data")))
            ' The parsed date is added as returned, without .Date, unlike the per-day dictionary
            ' above.
            Resultado.Add(aux)
        Next

        Return Resultado
    End Function
    ''' <summary>
    ''' Sums the hours a supervising teacher logged in 'FCT' summaries for students of one turma
    ''' between two dates, rounded to 2 decimals. Each summary row adds the difference between its
    ''' start and end times.
    ''' </summary>
    Public Function DaTotalHorasDadasFCTProfessor(IDProfessor As Integer, IDTurma As Integer, DataInicio As Date, DataFim As Date) As Double
        Dim QueryX As String
        Dim myTableX As DataSet
        Dim MyUtilService As New UtilService
        QueryX = ""

        ' All summary columns are fetched, because the loop below reads HoraInicioSumario and
        ' HoraFimSumario by their literal names.
        QueryX = "SELECT " & Tables.SumarioOrientadorAluno & ".* "

        QueryX = QueryX & "FROM " & Tables.SumarioOrientadorAluno & " INNER JOIN " & Tables.MatriculaAlunoFCT & " " & _
                    "ON " & Tables.SumarioOrientadorAluno & "." & SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT & " = " & Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " "

        ' The teacher is matched through Fk_ProfessorOrientador on the enrolment, not on the
        ' summary, so the summaries counted are those for students whose enrolment names this
        ' teacher.
        QueryX = QueryX & "Where (" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
                        SumarioOrientadorAluno.Columns.TipoSumario & " = 'FCT') AND (" & _
                        MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador & " = " & IDProfessor & ") "
        QueryX = QueryX & "AND (" & SumarioOrientadorAluno.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "



        myTableX = MyUtilService.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, QueryX)

        Dim Dataransact As DataRow
        Dim Resultado As Double = 0
        Dim DataInc As Date
        Dim DataFimc As Date
        Dim diferenca As TimeSpan
        Dim corrigir As Integer
        Dim nova As TimeSpan

        For Each Dataransact In myTableX.Tables(0).Rows
            ' A row with either time missing adds nothing to the total.
            If Not Dataransact("HoraInicioSumario") Is DBNull.Value And Not Dataransact("HoraFimSumario") Is DBNull.Value Then
                DataInc = CDate(Dataransact("HoraInicioSumario"))
                DataFimc = CDate(Dataransact("HoraFimSumario"))

                diferenca = DataFimc - DataInc

                ' An end time earlier than the start is treated as crossing midnight. For example,
                ' 22:30 to 01:15 gives a span of -21:15, which has Hours -21 and Minutes -15.
                ' Adding 24 to the hours makes TimeSpan(3, -15, 0), which is 2:45.
                If diferenca.Hours < 0 Then
                    corrigir = 24 + diferenca.Hours
                    nova = New TimeSpan(corrigir, diferenca.Minutes, 0)
                    diferenca = nova
                End If

                ' TotalHours keeps the fraction, so a span of 1:30 adds 1.5.
                Resultado = Resultado + diferenca.TotalHours
            End If

        Next

        Return Math.Round(Resultado, 2)
    End Function
    ''' <summary>
    ''' Counts the distinct dates on which one student attended at least MinimoHours in one turma
    ''' within the range. Absences are excluded.
    ''' </summary>
    Public Function DaTotalDiasFrequentadasFCTAluno(IDAluno As Integer, IDTurma As Integer, DataInicio As Date, DataFim As Date, MinimoHoras As Double) As Integer
        Dim QueryX As String
        Dim myTableX As DataSet
        Dim MyUtilService As New UtilService
        QueryX = ""
        ' The dates collected so far are kept as strings; Contains on this list removes duplicate
        ' dates before counting.
        Dim Resultado As New List(Of String)

        QueryX = "SELECT " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Data & " AS Dia, " & _
         Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Horas & " AS Horas "

        QueryX = QueryX & "FROM " & Tables.MatriculaAlunoFCT & " INNER JOIN " & Tables.MatriculaAlunoAssiduidadeFCT & " " & _
                    "ON " & Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " = " & Tables.MatriculaAlunoAssiduidadeFCT & "." & MatriculaAlunoAssiduidadeFCT.Columns.Fk_MatriculaAlunoFCT & " "

        QueryX = QueryX & "Where(" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & MatriculaAlunoFCT.Columns.Fk_Aluno & " = " & IDAluno & ") " & _
                        "AND (" & MatriculaAlunoAssiduidadeFCT.Columns.Faltou & " = 0) "
        QueryX = QueryX & "AND (" & MatriculaAlunoAssiduidadeFCT.Columns.Data & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "

        myTableX = MyUtilService.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, QueryX)

        Dim Dataransact As DataRow
        Dim Horas As Double

        For Each Dataransact In myTableX.Tables(0).Rows
            Horas = 0
            ' A NULL Horas value counts as 0, so such a row is counted only when MinimoHoras is 0
            ' or less.
            If Dataransact("Horas") IsNot DBNull.Value Then Horas = CDbl(Dataransact("Horas"))
            ' The threshold is checked on each row, not on a day's sum. With a minimum of 2, a day
            ' stored as two rows of 1.5 hours is not counted, while a day with one 2-hour row is.
            If Horas >= MinimoHoras Then
                If Not Resultado.Contains(CStr(Dataransact("Dia"))) Then Resultado.Add(CStr(Dataransact("Dia")))
            End If
        Next

        Return Resultado.Count
    End Function
    ''' <summary>
    ''' Builds a Nome/Horas/Dias table for the students supervised by one teacher in a turma. Each
    ''' student costs two queries: total hours, and days with at least 2 hours.
    ''' </summary>
    Public Function DaMapaAssiduidadeFCT(DataInicio As Date, DataFim As Date, IDTurma As Integer, IDProfessor As Integer) As DataTable
        Dim Resultado As New DataTable
        Dim HorasFCT As Double
        Dim diasFCT As Integer
        Dim ListaAlunos As List(Of DTOAlunosFCT)
        Dim myTurmaService As New TurmaWebService

        Resultado.Columns.Add("Nome", GetType(String))
        Resultado.Columns.Add("Horas", GetType(Double))
        Resultado.Columns.Add("Dias", GetType(Integer))

        Resultado.AcceptChanges()

        ListaAlunos = myTurmaService.DaListaAlunosFCT_DoProfessor(IDTurma, IDProfessor)
        For Each infoAluno As DTOAlunosFCT In ListaAlunos
            HorasFCT = DaTotalHorasFrequentadasFCTAluno(infoAluno.FK_Aluno, IDTurma, DataInicio, DataFim)
            ' The 2 is the MinimoHoras threshold: a day counts only if one attendance row reaches
            ' 2 hours.
            diasFCT = DaTotalDiasFrequentadasFCTAluno(infoAluno.FK_Aluno, IDTurma, DataInicio, DataFim, 2)
            Resultado.Rows.Add(New Object() {infoAluno.Nome, HorasFCT, diasFCT})
        Next

        Resultado.AcceptChanges()
        Return Resultado
    End Function
    ''' <summary>
    ''' Same table as the teacher overload, but it covers every FCT student of the turma from
    ''' DaListaAlunosFCT.
    ''' </summary>
    Public Function DaMapaAssiduidadeFCT(DataInicio As Date, DataFim As Date, IDTurma As Integer) As DataTable
        Dim Resultado As New DataTable
        Dim HorasFCT As Double
        Dim diasFCT As Integer
        Dim ListaAlunos As List(Of DTOAlunosFCT)
        Dim myTurmaService As New TurmaWebService

        Resultado.Columns.Add("Nome", GetType(String))
        Resultado.Columns.Add("Horas", GetType(Double))
        Resultado.Columns.Add("Dias", GetType(Integer))

        Resultado.AcceptChanges()

        ListaAlunos = myTurmaService.DaListaAlunosFCT(IDTurma)

        For Each infoAluno As DTOAlunosFCT In ListaAlunos
            HorasFCT = DaTotalHorasFrequentadasFCTAluno(infoAluno.FK_Aluno, IDTurma, DataInicio, DataFim)
            diasFCT = DaTotalDiasFrequentadasFCTAluno(infoAluno.FK_Aluno, IDTurma, DataInicio, DataFim, 2)
            Resultado.Rows.Add(New Object() {infoAluno.Nome, HorasFCT, diasFCT})
        Next


        Resultado.AcceptChanges()
        Return Resultado
    End Function
    ''' <summary>
    ''' Turns one enrolment's attendance list from EmpresaService into a two-column table of day and
    ''' hours, one row per DTO, in the list's order.
    ''' </summary>
    Public Function DaFolhaAssiduidadeFCT(IDMatriculaAlunoFCT As Integer) As DataTable
        Dim ListaAssiduidade As List(Of DTOFCTAssiduidade)
        Dim myEmpresaService As New EmpresaService
        Dim Resultado As New DataTable

        Resultado.Columns.Add("Data", GetType(String))
        Resultado.Columns.Add("Horas", GetType(Double))

        Resultado.AcceptChanges()

        ListaAssiduidade = myEmpresaService.DaListaAssiduidadeAlunoFCT(IDMatriculaAlunoFCT)

        For Each dtoinfo As DTOFCTAssiduidade In ListaAssiduidade
            Resultado.Rows.Add(New Object() {dtoinfo.Dia_Marcacao, dtoinfo.Horas_Marcacao})
        Next

        Resultado.AcceptChanges()

        Return Resultado
    End Function
    ''' <summary>
    ''' Builds a Data/Tempo/TextoSumario table from the teacher's 'FCT' summaries for the turma.
    ''' Tempo joins the start and end hours with " - ", and the date uses the current culture's
    ''' short date format.
    ''' </summary>
    Public Function DaSumariosFCT(IDTurma As Integer, IDProfessorFCT As Integer) As DataTable
        Dim ListaSumarios As List(Of DTOSumarioOrientadorAluno)
        Dim myEmpresaService As New EmpresaService
        Dim Resultado As New DataTable

        Resultado.Columns.Add("Data", GetType(String))
        Resultado.Columns.Add("Tempo", GetType(String))
        Resultado.Columns.Add("TextoSumario", GetType(String))

        Resultado.AcceptChanges()

        ' The first argument is passed as 0, and the last one selects the summary type.
        ListaSumarios = myEmpresaService.DaListaSumariosOrientadorAluno(0, IDTurma, IDProfessorFCT, "FCT")

        For Each dtoinfo As DTOSumarioOrientadorAluno In ListaSumarios
            Resultado.Rows.Add(New Object() {dtoinfo.DataSumario.ToShortDateString, dtoinfo.Hora_Inicio & " - " & dtoinfo.Hora_Fim, dtoinfo.Sumario})
        Next

        Resultado.AcceptChanges()
        Return Resultado
    End Function
    ''' <summary>
    ''' Same as DaSumariosFCT but for 'PAP' summaries, with Tempo left empty in every row.
    ''' </summary>
    Public Function DaSumariosPAP(IDTurma As Integer, IDProfessorPAP As Integer) As DataTable
        Dim ListaSumarios As List(Of DTOSumarioOrientadorAluno)
        Dim myEmpresaService As New EmpresaService
        Dim Resultado As New DataTable

        Resultado.Columns.Add("Data", GetType(String))
        Resultado.Columns.Add("Tempo", GetType(String))
        Resultado.Columns.Add("TextoSumario", GetType(String))

        Resultado.AcceptChanges()

        ListaSumarios = myEmpresaService.DaListaSumariosOrientadorAluno(0, IDTurma, IDProfessorPAP, "PAP")

        For Each dtoinfo As DTOSumarioOrientadorAluno In ListaSumarios
            Resultado.Rows.Add(New Object() {dtoinfo.DataSumario.ToShortDateString, "", dtoinfo.Sumario})
        Next

        Resultado.AcceptChanges()
        Return Resultado
    End Function
    ''' <summary>
    ''' Builds the evaluation sheet: one row per student with the process number, name, the three
    ''' yearly grades and the final grade written with their words, and the academic-year and turma
    ''' labels shared by all rows. The result is sorted by Nome.
    ''' </summary>
    Public Function DaPautaAvaliacaoFCT(IDTurma As Integer, IDEscola As Integer) As DataTable
        Dim Resultado As New DataTable
        Dim ListaFinal As List(Of DTOAlunoParaAvaliacaoFCT)
        Dim myTurmaWebService As New TurmaWebService
        Dim myTurmaService As New TurmaService
        Dim myUtilService As New UtilService
        Dim aux As DataView

        Resultado.Columns.Add("NumProcesso", GetType(Integer))
        Resultado.Columns.Add("Nome", GetType(String))
        Resultado.Columns.Add("CF_1Ano", GetType(String))
        Resultado.Columns.Add("CF_2Ano", GetType(String))
        Resultado.Columns.Add("CF_3Ano", GetType(String))
        Resultado.Columns.Add("CF", GetType(String))
        Resultado.Columns.Add("AnoLectivo1", GetType(String))
        Resultado.Columns.Add("AnoLectivo2", GetType(String))
        Resultado.Columns.Add("AnoLectivo3", GetType(String))
        Resultado.Columns.Add("Turma1", GetType(String))
        Resultado.Columns.Add("Turma2", GetType(String))
        Resultado.Columns.Add("Turma3", GetType(String))

        Resultado.AcceptChanges()

        Dim turma1Ano As String = ""
        Dim turma2Ano As String = ""
        Dim turma3Ano As String = ""
        ' The "/" values act as "not yet found" markers for the year labels, and the empty strings
        ' do the same for the turma labels.
        Dim Ano1Lectivo As String = "/"
        Dim Ano2Lectivo As String = "/"
        Dim Ano3Lectivo As String = "/"
        Dim mediafinal As String
        Dim positivaSemextenso As String
        Dim negativasSemExtenso As String
        Dim negativasComExtenso As String
        Dim Media As String

        ' Passing an empty list of student ids asks TurmaWebService for the whole turma, in
        ' contrast with DaDataClassificacaoFinalFCT, which passes one id.
        ListaFinal = myTurmaWebService.DaListaAlunosParaAvaliacaoFCT(IDTurma, IDEscola, New List(Of Integer))
        For Each dtoinfo As DTOAlunoParaAvaliacaoFCT In ListaFinal

            ' Each grade column defaults to "--" and keeps it when the grade is 0.
            ' positivaSemextenso, negativasSemExtenso and negativasComExtenso hold the formatted
            ' Nota_1Ano, Nota_2Ano and Nota_3Ano for CF_1Ano, CF_2Ano and CF_3Ano.
            positivaSemextenso = "--"
            negativasSemExtenso = "--"
            negativasComExtenso = "--"

            mediafinal = "--"
            Media = ""

            ' Each year label is filled from the first student whose value is not 0 and then stays
            ' fixed. A starting year N becomes the text "N/N+1".
            If Ano1Lectivo = "/" Then Ano1Lectivo = CStr(IIf(dtoinfo.AnoLectivo_1Ano = 0, "/", dtoinfo.AnoLectivo_1Ano & "/" & dtoinfo.AnoLectivo_1Ano + 1))
            If Ano2Lectivo = "/" Then Ano2Lectivo = CStr(IIf(dtoinfo.AnoLectivo_2Ano = 0, "/", dtoinfo.AnoLectivo_2Ano & "/" & dtoinfo.AnoLectivo_2Ano + 1))
            If Ano3Lectivo = "/" Then Ano3Lectivo = CStr(IIf(dtoinfo.AnoLectivo_3Ano = 0, "/", dtoinfo.AnoLectivo_3Ano & "/" & dtoinfo.AnoLectivo_3Ano + 1))

            ' Each turma name is looked up only once, from the first student with a nonzero turma
            ' key, which saves a DaNomeDaTurma call per student.
            If turma1Ano = "" Then If dtoinfo.FKTurma_1Ano <> 0 Then turma1Ano = myTurmaService.DaNomeDaTurma(dtoinfo.FKTurma_1Ano)
            If turma2Ano = "" Then If dtoinfo.FKTurma_2Ano <> 0 Then turma2Ano = myTurmaService.DaNomeDaTurma(dtoinfo.FKTurma_2Ano)
            If turma3Ano = "" Then If dtoinfo.FKTurma_3Ano <> 0 Then turma3Ano = myTurmaService.DaNomeDaTurma(dtoinfo.FKTurma_3Ano)


            If dtoinfo.Nota_1Ano <> 0 Then
                Media = CStr(dtoinfo.Nota_1Ano)
                Dim partes() As String
                ' The grade is turned into text with CStr using the current culture and split on a
                ' comma. A whole grade such as 14 gives one part and becomes "14 (" plus
                ' PorExtenso2's text for 14 plus ")". A grade of 14,5 gives two parts, each
                ' converted separately with " vírgula " between them.
                partes = Split(Media, ",")
                If UBound(partes) = 0 Then
                    positivaSemextenso = Media & " (" & myUtilService.PorExtenso2(CInt(Media)) & ")"
                Else
                    positivaSemextenso = Media & " (" & myUtilService.PorExtenso2(CInt(partes(0))) & " vírgula " & myUtilService.PorExtenso2(CInt(partes(1))) & ")"
                End If

            End If

            If dtoinfo.Nota_2Ano <> 0 Then
                Media = CStr(dtoinfo.Nota_2Ano)
                Dim partes() As String
                partes = Split(Media, ",")
                If UBound(partes) = 0 Then
                    negativasSemExtenso = Media & " (" & myUtilService.PorExtenso2(CInt(Media)) & ")"
                Else
                    negativasSemExtenso = Media & " (" & myUtilService.PorExtenso2(CInt(partes(0))) & " vírgula " & myUtilService.PorExtenso2(CInt(partes(1))) & ")"
                End If
            End If

            If dtoinfo.Nota_3Ano <> 0 Then
                Media = CStr(dtoinfo.Nota_3Ano)
                Dim partes() As String
                partes = Split(Media, ",")
                If UBound(partes) = 0 Then
                    negativasComExtenso = Media & " (" & myUtilService.PorExtenso2(CInt(Media)) & ")"
                Else
                    negativasComExtenso = Media & " (" & myUtilService.PorExtenso2(CInt(partes(0))) & " vírgula " & myUtilService.PorExtenso2(CInt(partes(1))) & ")"
                End If
            End If

            ' The final grade is formatted the same way as the yearly grades and goes into the CF
            ' column.
            If dtoinfo.Nota_Final <> 0 Then
                Media = CStr(dtoinfo.Nota_Final)
                Dim partes() As String
                partes = Split(Media, ",")
                If UBound(partes) = 0 Then
                    mediafinal = Media & " (" & myUtilService.PorExtenso2(CInt(Media)) & ")"
                Else
                    mediafinal = Media & " (" & myUtilService.PorExtenso2(CInt(partes(0))) & " vírgula " & myUtilService.PorExtenso2(CInt(partes(1))) & ")"
                End If
            End If

            Resultado.Rows.Add(New Object() {dtoinfo.Numero_Processo, dtoinfo.Nome_Aluno, positivaSemextenso, negativasSemExtenso, negativasComExtenso,
                                mediafinal,
                                Ano1Lectivo, Ano2Lectivo, Ano3Lectivo, turma1Ano, turma2Ano, turma3Ano})
        Next

        Resultado.AcceptChanges()

        ' The loop above may have filled the labels only partway through the list. This pass
        ' copies the final labels onto every row, so all rows, including earlier ones, show the
        ' same years and turmas.
        For Each Dataransact As DataRow In Resultado.Rows
            Dataransact("AnoLectivo1") = Ano1Lectivo
            Dataransact("AnoLectivo2") = Ano2Lectivo
            Dataransact("AnoLectivo3") = Ano3Lectivo
            Dataransact("Turma1") = turma1Ano
            Dataransact("Turma2") = turma2Ano
            Dataransact("Turma3") = turma3Ano
        Next

        Resultado.AcceptChanges()


        ' Sorting the DefaultView and calling ToTable returns a new table in Nome order; the
        ' original table keeps its insertion order.
        aux = Resultado.DefaultView
        aux.Sort = "Nome"
        Return aux.ToTable()
    End Function

    ''' <summary>
    ''' Returns the date text of one student's most recent evaluation year: Data_3Ano if set,
    ''' otherwise Data_2Ano, otherwise Data_1Ano. The result is an empty string when the list is
    ''' empty.
    ''' </summary>
    Public Function DaDataClassificacaoFinalFCT(IDEscola As Integer, IDAluno As Integer, IDTurma As Integer) As String
        Dim ListaFinal As List(Of DTOAlunoParaAvaliacaoFCT)
        Dim myTurmaWebService As New TurmaWebService
        Dim Lista As New List(Of Integer)
        Lista.Add(IDAluno)
        Dim Resultado As String = ""

        ListaFinal = myTurmaWebService.DaListaAlunosParaAvaliacaoFCT(IDTurma, IDEscola, Lista)

        ' If several DTOs come back, the last one's date wins.
        For Each dtoinfo As DTOAlunoParaAvaliacaoFCT In ListaFinal
            ' In VB, comparing Nothing with "" using <> is False, so a Nothing date is treated as
            ' empty and the check falls through to the earlier year.
            If dtoinfo.Data_3Ano <> "" Then
                Resultado = dtoinfo.Data_3Ano
            Else
                If dtoinfo.Data_2Ano <> "" Then
                    Resultado = dtoinfo.Data_2Ano
                Else
                    Resultado = dtoinfo.Data_1Ano
                End If
            End If
        Next

        Return Resultado
    End Function
    ''' <summary>
    ''' Returns the key of the student's enrolment in the turma from the first matching row, or 0
    ''' when there is no such enrolment.
    ''' </summary>
    Public Function DaIDMatriculaFCT(IDAluno As Integer, IDTurma As Integer) As Integer
        Dim aux As DataSet
        aux = DB.Select(MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT).From(MatriculaAlunoFCT.Schema).Where(MatriculaAlunoFCT.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
        .And(MatriculaAlunoFCT.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        If aux.Tables(0).Rows.Count = 0 Then Return 0
        If aux.Tables(0).Rows(0)(0) Is DBNull.Value Then Return 0
        Return CInt(aux.Tables(0).Rows(0)(0))

    End Function
    ''' <summary>
    ''' Returns the PAP schedule for a school, academic year and course, grouped by phase name. Each
    ''' phase lists its activities with the deadline text, or "--" when no deadline is set.
    ''' </summary>
    Public Function DaCronogramaPAP(IDEscola As Integer, AnoLectivo As Integer, FKCurso As Integer) As Dictionary(Of String, List(Of DTOCronogramaPAP))
        Dim Resultado As New Dictionary(Of String, List(Of DTOCronogramaPAP))
        Dim aux As New DataSet
        aux = DB.Select().From(CronogramaPAP.Schema).Where(CronogramaPAP.Columns.Fk_Escola).IsEqualTo(IDEscola) _
        .And(CronogramaPAP.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(CronogramaPAP.Columns.Fk_Curso).IsEqualTo(FKCurso).ExecuteDataSet
        ' When no rows exist, the default schedule is inserted and queried again, so the first
        ' call for a combination creates its 11 activities.
        If aux.Tables(0).Rows.Count = 0 Then
            CriaCronogramaPAP(IDEscola, AnoLectivo, FKCurso)
            aux = DB.Select().From(CronogramaPAP.Schema).Where(CronogramaPAP.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(CronogramaPAP.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(CronogramaPAP.Columns.Fk_Curso).IsEqualTo(FKCurso).ExecuteDataSet
        End If

        Dim Fase As String
        Dim myRow As DataRow
        Dim aux1 As List(Of DTOCronogramaPAP)
        Dim DataLimite As String
        Dim aux2 As DataRow
        For Each myRow In aux.Tables(0).Rows
            Fase = CStr(myRow("Fase"))
            ' A phase is processed the first time it appears; the filtered Select then gathers all
            ' its rows at once. Dictionary keys therefore follow the order in which phases first
            ' appear in the result set.
            If Not Resultado.ContainsKey(Fase) Then
                aux1 = New List(Of DTOCronogramaPAP)
                For Each aux2 In aux.Tables(0).Select("Fase = '" & Fase & "'")
                    DataLimite = "--"
                    If Not aux2("DataLimite") Is DBNull.Value Then DataLimite = CStr(aux2("DataLimite"))
                    ' FK_Curso is read through DataRows.Try with 0 as the supplied default, unlike
                    ' the other columns, which are cast directly.
                    aux1.Add(New DTOCronogramaPAP(CInt(aux2("PK_CronogramaPAP")), Fase, CStr(aux2("Actividade")), DataLimite, DataRows.Try(aux2, "FK_Curso", 0)))
                Next
                Resultado.Add(Fase, aux1)
            End If
        Next

        Return Resultado
    End Function
    ''' <summary>
    ''' Inserts the default schedule: 4 anteprojecto activities, 2 for each intermediate evaluation
    ''' and 3 for the final one, 11 rows in total, all with no deadline.
    ''' </summary>
    Private Sub CriaCronogramaPAP(IDEscola As Integer, AnoLectivo As Integer, FKCurso As Integer)
        Dim myMatriz As New Dictionary(Of String, List(Of String))
        Dim aux As List(Of String)
        Dim NovaAtividade As CronogramaPAP
        Dim i As Integer

        aux = New List(Of String)
        aux.Add("Apresentação do Anteprojecto")
        aux.Add("Divulgação do resultado da apreciação")
        aux.Add("Apresentação do Anteprojecto (reformulação)")
        aux.Add("Divulgação do resultado de nova apreciação")
        myMatriz.Add("ANTEPROJECTO", aux)

        aux = New List(Of String)
        aux.Add("Entrega do projecto")
        aux.Add("Divulgação de resultados")
        myMatriz.Add("1ª AVALIAÇÃO INTERMÉDIA", aux)

        aux = New List(Of String)
        aux.Add("Entrega do projecto")
        aux.Add("Divulgação de resultados")
        myMatriz.Add("2ª AVALIAÇÃO INTERMÉDIA", aux)

        aux = New List(Of String)
        aux.Add("Entrega do projecto")
        aux.Add("Divulgação de resultados")
        aux.Add("Apresentação e defesa do projecto")
        myMatriz.Add("AVALIAÇÃO FINAL", aux)

        For Each fase As String In myMatriz.Keys
            For i = 0 To myMatriz(fase).Count - 1
                ' Each activity is a new CronogramaPAP built with key 0 and saved separately, one
                ' Save per row.
                NovaAtividade = New CronogramaPAP(0)
                NovaAtividade.Fk_Escola = IDEscola
                NovaAtividade.AnoLectivo = AnoLectivo
                NovaAtividade.Fase = fase
                NovaAtividade.Actividade = myMatriz(fase).Item(i)
                NovaAtividade.DataLimiteHasValue = False
                NovaAtividade.Fk_Curso = FKCurso
                NovaAtividade.Save()
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sets or clears one schedule activity's deadline. An empty string, and also Nothing, which VB
    ''' compares as equal to "", clears it; any other text is parsed by CDateMinha and only its day
    ''' part is stored.
    ''' </summary>
    Public Sub AlteraDataCronogramaPAP(IDCronogramaPAP As Integer, Data As String)
        Dim aux As New CronogramaPAP(IDCronogramaPAP)
        If Data = "" Then
            aux.DataLimiteHasValue = False
        Else
            aux.DataLimite = UtilService.CDateMinha(Data).Date
        End If
        aux.Save()
    End Sub

    ''' <summary>
    ''' Lists the FCT dossier entries of one enrolment, newest first by Data. The attachment bytes
    ''' are Nothing when the column is NULL.
    ''' </summary>
    Public Function DaDossierAlunoFCT(IDMatriculaFCT As Integer) As List(Of DTODossierAlunoFCTPAP)
        Dim Resultado As New List(Of DTODossierAlunoFCTPAP)
        Dim DataSet As DataSet
        Dim fichByte As Byte()
        DataSet = DB.Select().From(DossierFCT_AlunoProfissional.Schema).Where(DossierFCT_AlunoProfissional.Columns.Fk_MatriculaAlunoFCT).IsEqualTo(IDMatriculaFCT).OrderDesc(DossierFCT_AlunoProfissional.Columns.Data).ExecuteDataSet
        For Each DataransactT As DataRow In DataSet.Tables(0).Rows
            fichByte = Nothing
            If Not DataransactT("FicheiroAnexo") Is DBNull.Value Then
                fichByte = CType(DataransactT("FicheiroAnexo"), Byte())
            End If
            ' The date is passed to the DTO as text through CStr, and GravaRegistoDossierAlunoFCT
            ' parses it back with CDateMinha.
            Resultado.Add(New DTODossierAlunoFCTPAP(CInt(DataransactT("Pk_DossierFCTAlunoProfissional")), IDMatriculaFCT, CStr(DataransactT("Data")), CStr(DataransactT("Assunto")), CStr(DataransactT("NomeFicheiro")), fichByte))
        Next
        Return Resultado
    End Function
    ''' <summary>
    ''' Loads or creates the dossier record identified by DTO.PK_DossierAluno, overwrites every
    ''' field from the DTO and saves it. A Nothing Ficheiro_Anexo is copied as it is.
    ''' </summary>
    Public Sub GravaRegistoDossierAlunoFCT(DTO As DTODossierAlunoFCTPAP)
        Dim myNovoRegisto As New DossierFCT_AlunoProfissional(DTO.PK_DossierAluno)
        myNovoRegisto.Fk_MatriculaAlunoFCT = DTO.FK_MatriculaFCTPAP
        myNovoRegisto.Data = UtilService.CDateMinha(DTO.Data_Registo)
        myNovoRegisto.Assunto = DTO.Assunto_Registo
        myNovoRegisto.NomeFicheiro = DTO.Nome_Ficheiro
        myNovoRegisto.FicheiroAnexo = DTO.Ficheiro_Anexo
        myNovoRegisto.Save()
    End Sub
    ''' <summary>
    ''' Deletes the dossier entry by its key through the record class's Delete.
    ''' </summary>
    Public Sub ApagaRegistoDossierAlunoFCT(IDDossierAluno As Integer)
        DossierFCT_AlunoProfissional.Delete(IDDossierAluno)
    End Sub




    ''' <summary>
    ''' Same as DaDossierAlunoFCT but reads the PAP dossier table, keyed by the PAP enrolment and
    ''' its own primary-key column.
    ''' </summary>
    Public Function DaDossierAlunoPAP(IDMatriculaPAP As Integer) As List(Of DTODossierAlunoFCTPAP)
        Dim Resultado As New List(Of DTODossierAlunoFCTPAP)
        Dim DataSet As DataSet
        Dim fichByte As Byte()
        DataSet = DB.Select().From(DossierPAP_AlunoProfissional.Schema).Where(DossierPAP_AlunoProfissional.Columns.Fk_MatriculaAlunoPAP).IsEqualTo(IDMatriculaPAP).OrderDesc(DossierPAP_AlunoProfissional.Columns.Data).ExecuteDataSet
        For Each DataransactT As DataRow In DataSet.Tables(0).Rows
            fichByte = Nothing
            If Not DataransactT("FicheiroAnexo") Is DBNull.Value Then
                fichByte = CType(DataransactT("FicheiroAnexo"), Byte())
            End If
            Resultado.Add(New DTODossierAlunoFCTPAP(CInt(DataransactT("Pk_DossierPAPAlunoProfissional")), IDMatriculaPAP, CStr(DataransactT("Data")), CStr(DataransactT("Assunto")), CStr(DataransactT("NomeFicheiro")), fichByte))
        Next
        Return Resultado
    End Function
    ''' <summary>
    ''' Same as GravaRegistoDossierAlunoFCT, except that the DTO's FK_MatriculaFCTPAP is stored as
    ''' the PAP enrolment key.
    ''' </summary>
    Public Sub GravaRegistoDossierAlunoPAP(DTO As DTODossierAlunoFCTPAP)
        Dim myNovoRegisto As New DossierPAP_AlunoProfissional(DTO.PK_DossierAluno)
        myNovoRegisto.Fk_MatriculaAlunoPAP = DTO.FK_MatriculaFCTPAP
        myNovoRegisto.Data = UtilService.CDateMinha(DTO.Data_Registo)
        myNovoRegisto.Assunto = DTO.Assunto_Registo
        myNovoRegisto.NomeFicheiro = DTO.Nome_Ficheiro
        myNovoRegisto.FicheiroAnexo = DTO.Ficheiro_Anexo
        myNovoRegisto.Save()
    End Sub
    ''' <summary>
    ''' Deletes one PAP dossier entry by its key.
    ''' </summary>
    Public Sub ApagaRegistoDossierAlunoPAP(IDDossierAluno As Integer)
        DossierPAP_AlunoProfissional.Delete(IDDossierAluno)
    End Sub

End Class
End Namespace
