' Builds absence totals (justified and unjustified) from the recovery-exam table
' EstatutoAlunoProvasRecuperacao and the corrective-measure table EstatutoAlunoMedidasCorrectiva,
' using hand-built SQL that each method runs through ServicoUtil.GetDataSet on the
' SubSonicProvider default connection. GetDataTableTotalFaltasRecuperadas returns one row per
' source record for a set of classes, tagging each row with the table it came from. The
' per-enrolment functions add the SUM aggregates for one enrolment and curriculum matrix. The
' course-wide functions add the sums from both tables across the enrolments returned by
' MatriculaService.getPKsMatricula3Anos. The methods share no state and can be called in any
' order.
Imports System.Web
Imports System.Web.HttpPostedFile
Imports System.Web.HttpServerUtility
Imports System.Web.HttpApplicationState
Imports System.Web.Caching
Imports SubSonic
Imports System.Data
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class FaltasService

#Region "Confiro Resultados Recuperação de Notas"


#Region "Área que busca apenas o total de falta mesmo e carrega na tabela de recupera"


    ''' <summary>
    ''' ListaT holds class (Turma) keys. The result has one row per distinct
    ''' matrix/enrolment/absence combination, first from the recovery-exam table tagged "PR", then
    ''' from the corrective-measure table tagged "MC", so one student can appear in both groups.
    ''' </summary>
    Public Function GetDataTableTotalFaltasRecuperadas(ByVal ListaT As List(Of Integer)) As DataTable
        Dim IDMatricula As Integer
        Dim IDMatriz As Integer
        Dim DT As DataTable = New DataTable
        Dim DS As DataSet = New DataSet
        Dim Qy As String = ""

        ' Callers read by these column names, and the Rows.Add calls below pass values
        ' positionally in this same order.
        DT.Columns.Add("IDMatricula", GetType(Integer))
        DT.Columns.Add("IDMatriz", GetType(Integer))
        DT.Columns.Add("TipoMedida", GetType(String))
        DT.Columns.Add("TotalFI", GetType(Integer))
        DT.Columns.Add("TotalFJ", GetType(Integer))
        DT.Columns.Add("TotalFaltas", GetType(Integer))
        DT.AcceptChanges()


        Dim TotalI As Integer
        Dim TotalJ As Integer

        'Primeiramente vamos levantar os valores que de todos as tabelas de recuperação
        Qy = "SELECT DISTINCT " & EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn.QualifiedName & ", " & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & ",  " & EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera & " AS TotalI, " & EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera & " AS TotalJ  "
        ' The join reaches the recovery table through the curriculum matrix only. Every
        ' enrolment's record for a matrix offered in any listed class is returned, whether or not
        ' that enrolment belongs to the class.
        Qy = Qy & "FROM " & Tables.OfertaCurricular & " INNER JOIN " & Tables.DistribuicaoCurricular & " ON " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_DistribuicaoCurricular & " = " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular & " INNER JOIN " & _
        Tables.EstatutoAlunoProvasRecuperacao & " ON " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & Tables.EstatutoAlunoProvasRecuperacao & "." & EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular & " "
        ' BuildIN turns the class list into the IN clause. DISTINCT collapses duplicate join rows,
        ' for example two listed offers that share one distribution. It also merges two records
        ' with identical matrix, enrolment and absence values into a single row.
        Qy = Qy & "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " IN " & UtilService.BuildIN(ListaT, "") & ")  "
        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qy)

        For Each DR As DataRow In DS.Tables(0).Rows
            ' Each field is read through TryGetValue with 0 as the fallback. The looked-up names
            ' depend on the SELECT producing columns named Fk_MatrizCurricular and Fk_Matricula.
            IDMatriz = ServicoUtil.TryGetValue(Of Integer)(DR("Fk_MatrizCurricular"), 0)
            IDMatricula = ServicoUtil.TryGetValue(Of Integer)(DR("Fk_Matricula"), 0)
            TotalJ = ServicoUtil.TryGetValue(Of Integer)(DR("TotalJ"), 0)
            TotalI = ServicoUtil.TryGetValue(Of Integer)(DR("TotalI"), 0)
            ' TotalFaltas is the sum of the two counts. With TotalI 3 and TotalJ 2, the row holds
            ' 3, 2 and 5.
            DT.Rows.Add(IDMatricula, IDMatriz, "PR", TotalI, TotalJ, TotalI + TotalJ)
        Next
        ' AcceptChanges marks the added rows as Unchanged, so GetChanges on the returned table
        ' reports nothing.
        DT.AcceptChanges()

        'Primeiramente vamos levantar os valores que de todos as tabelas de recuperação
        Qy = "SELECT DISTINCT " & EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn.QualifiedName & ", " & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & ",  " & EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera & " AS TotalI, " & EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera & " AS TotalJ  "
        ' This is the same query and loop shape as above, run against the corrective-measure
        ' table. Its rows are appended to the same DataTable.
        Qy = Qy & "FROM " & Tables.OfertaCurricular & " INNER JOIN " & Tables.DistribuicaoCurricular & " ON " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_DistribuicaoCurricular & " = " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular & " INNER JOIN " & _
        Tables.EstatutoAlunoMedidasCorrectiva & " ON " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & Tables.EstatutoAlunoMedidasCorrectiva & "." & EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular & " "
        Qy = Qy & "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " IN " & UtilService.BuildIN(ListaT, "") & ")  "
        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qy)

        For Each DR As DataRow In DS.Tables(0).Rows
            IDMatriz = ServicoUtil.TryGetValue(Of Integer)(DR("Fk_MatrizCurricular"), 0)
            IDMatricula = ServicoUtil.TryGetValue(Of Integer)(DR("Fk_Matricula"), 0)
            TotalJ = ServicoUtil.TryGetValue(Of Integer)(DR("TotalJ"), 0)
            TotalI = ServicoUtil.TryGetValue(Of Integer)(DR("TotalI"), 0)
            DT.Rows.Add(IDMatricula, IDMatriz, "MC", TotalI, TotalJ, TotalI + TotalJ)
        Next

        DT.AcceptChanges()

        ' If neither query returns rows, the caller gets an empty table that still has all six
        ' columns.
        Return DT

    End Function

    ''' <summary>
    ''' Adds the summed unjustified and justified absences for one enrolment and matrix in the
    ''' recovery-exam table. The IDs are concatenated into the SQL as integers.
    ''' </summary>
    Function DaTotalFaltasAlunoRecuperaFJ_FI(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer) As Integer
        Dim Consultasql As String
        Dim Retorno As Integer = 0
        Dim stotal As Integer = 0
        Dim stotalX As Integer = 0
        Dim RW As DataRow
        Dim DS As DataSet

        ' An aggregate with no GROUP BY returns exactly one row. SUM over no matching records
        ' yields NULL, which the DBNull checks turn into 0.
        Consultasql = "SELECT SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera & ") AS TotalI, SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera & ") AS TotalJ  "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular & " = " & IDMatriz & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        ' The single row is read here. If the records sum to 4 unjustified and 1 justified
        ' absence, the function returns 5. A NULL column contributes 0 while the other still
        ' counts.
        For Each RW In DS.Tables(0).Rows
            If RW.Item("TotalJ") IsNot System.DBNull.Value Then
                stotalX = RW.Item("TotalJ")
            End If
            If RW.Item("TotalI") IsNot System.DBNull.Value Then
                stotal = RW.Item("TotalI")
            End If
            Retorno = stotalX + stotal
        Next
        Return Retorno
    End Function

    ''' <summary>
    ''' Same calculation as DaTotalFaltasAlunoRecuperaFJ_FI, but over the corrective-measure table
    ''' for one enrolment and matrix.
    ''' </summary>
    Function DaTotalFaltasAlunoRecuperaMedidaFJ_FI(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer) As Integer
        Dim Consultasql As String
        Dim Retorno As Integer = 0
        Dim stotal As Integer = 0
        Dim stotalX As Integer = 0
        Dim RW As DataRow
        Dim DS As DataSet

        Consultasql = "SELECT SUM(" & EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera & ") AS TotalI, SUM(" & EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera & ") AS TotalJ  "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoMedidasCorrectiva & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular & " = " & IDMatriz & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            If RW.Item("TotalJ") IsNot System.DBNull.Value Then
                stotalX = RW.Item("TotalJ")
            End If
            If RW.Item("TotalI") IsNot System.DBNull.Value Then
                stotal = RW.Item("TotalI")
            End If
            Retorno = stotalX + stotal
        Next
        Return Retorno
    End Function

    ''' <summary>
    ''' Returns only the summed justified absences from the recovery-exam table for one enrolment
    ''' and matrix. It returns 0 when no record matches.
    ''' </summary>
    Function DaTotalFaltasAlunoRecuperaFJ(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer) As Integer
        Dim Consultasql As String
        Dim Retorno As Integer = 0
        Dim RW As DataRow
        Dim DS As DataSet

        Consultasql = "SELECT SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera & ") AS TotalJ  "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular & " = " & IDMatriz & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            If RW.Item("TotalJ") IsNot System.DBNull.Value Then
                Retorno = RW.Item("TotalJ")
            End If
        Next
        Return Retorno
    End Function

    ''' <summary>
    ''' Returns only the summed unjustified absences from the recovery-exam table for one enrolment
    ''' and matrix. It returns 0 when no record matches.
    ''' </summary>
    Function DaTotalFaltasAlunoRecuperaFI(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer) As Integer
        Dim Consultasql As String
        Dim Retorno As Integer = 0
        Dim RW As DataRow
        Dim DS As DataSet

        Consultasql = "SELECT SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera & ") AS TotalI "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular & " = " & IDMatriz & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            If RW.Item("TotalI") IsNot System.DBNull.Value Then
                Retorno = RW.Item("TotalI")
            End If
        Next
        Return Retorno
    End Function

    ''' <summary>
    ''' Returns the summed unjustified absences from the corrective-measure table for one enrolment
    ''' and matrix. It returns 0 when no record matches.
    ''' </summary>
    Function DaTotalFaltasAlunoRecuperaMedidaFI(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer) As Integer
        Dim Consultasql As String
        Dim Retorno As Integer = 0
        Dim RW As DataRow
        Dim DS As DataSet

        Consultasql = "SELECT SUM(" & EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera & ") AS TotalI "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoMedidasCorrectiva & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular & " = " & IDMatriz & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            If RW.Item("TotalI") IsNot System.DBNull.Value Then
                Retorno = RW.Item("TotalI")
            End If
        Next
        Return Retorno
    End Function
#End Region


#Region "Área que busca Apenas o total de Faltas, aplicado para o aluno não perder a falta"

    ''' <summary>
    ''' Adds the justified absences from both tables across every matrix of a group of enrolments,
    ''' not just one matrix.
    ''' </summary>
    Function DaTotalFaltasAlunoCursoFJ_Recupera_e_Medidas(ByVal IDMatricula As Integer) As Integer

        Dim Retorno As Integer = 0
        Dim Consultasql As String = ""
        Dim DS As DataSet = New DataSet
        Dim MatriculaServico As MatriculaService = New MatriculaService
        Dim Listadematriculas As List(Of Integer)
        Dim RW As DataRow

        ' The returned list is used as the set of enrolment keys. Count is read directly, so the
        ' call has to return a list object.
        Listadematriculas = MatriculaServico.getPKsMatricula3Anos(IDMatricula)

        ' The fallback makes sure the IN clause always holds at least the given enrolment.
        If Listadematriculas.Count = 0 Then
            Listadematriculas.Add(IDMatricula)
        End If

        Consultasql = "SELECT SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera & ") AS TotalJ  "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(Listadematriculas, "") & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            ' A plain assignment is enough because the aggregate gives one row. Try passes 0 as
            ' the fallback for a NULL sum.
            Retorno = RW.Try("TotalJ", 0)
        Next


        ' The corrective-measure sum is queried for the same enrolment list, so both totals cover
        ' the same enrolments.
        Consultasql = "SELECT SUM(" & EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera & ") AS TotalJ  "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoMedidasCorrectiva & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(Listadematriculas, "") & ")  "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            ' Here the value is added rather than assigned. With 4 from recovery exams and 1 from
            ' corrective measures, the function returns 5.
            Retorno += RW.Try("TotalJ", 0)
        Next

        Return Retorno

    End Function

    ''' <summary>
    ''' Same flow as the justified-absence version above, summing unjustified absences from both
    ''' tables across the enrolment list.
    ''' </summary>
    Function DaTotalFaltasAlunoCursoFI_Recupera_e_Medidas(ByVal IDMatricula As Integer) As Integer

        Dim Retorno As Integer = 0
        Dim Consultasql As String = ""
        Dim DS As DataSet = New DataSet
        Dim MatriculaServico As MatriculaService = New MatriculaService
        Dim Listadematriculas As List(Of Integer)
        Dim RW As DataRow

        Listadematriculas = MatriculaServico.getPKsMatricula3Anos(IDMatricula)

        If Listadematriculas.Count = 0 Then
            Listadematriculas.Add(IDMatricula)
        End If

        Consultasql = "SELECT SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera & ") AS TotalI "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(Listadematriculas, "") & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            ' Unlike the justified version, NULL is handled with explicit DBNull checks. A table
            ' with no matching records leaves the running total unchanged.
            If RW.Item("TotalI") IsNot System.DBNull.Value Then
                Retorno = RW.Item("TotalI")
            End If
        Next


        Consultasql = "SELECT SUM(" & EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera & ") AS TotalI "
        Consultasql = Consultasql & "FROM " & Tables.EstatutoAlunoMedidasCorrectiva & " "
        Consultasql = Consultasql & "WHERE (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(Listadematriculas, "") & ") "

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Consultasql)
        For Each RW In DS.Tables(0).Rows
            If RW.Item("TotalI") IsNot System.DBNull.Value Then
                ' The corrective-measure sum is added to the recovery-exam sum. For example, 2
                ' plus 0 when only NULL came back gives 2.
                Retorno += RW.Item("TotalI")
            End If
        Next

        ' The result is 0 when neither table has records for any enrolment in the list.
        Return Retorno
    End Function

#End Region

#End Region

End Class
End Namespace
