' Builds a grid-ready DataTable of monthly summary counts and derived time values for the teachers
' holding one role (IDCargo) in a school year. IDCargo picks one of four near-identical branches:
' 1 and 2 join classes to summaries of type "DT" or "DC" through the class's director teacher or
' course director teacher, while 3 and 4 group FCT or PAP enrolments by supervising teacher. Each
' branch loads its teachers in one query. It then asks ServicoProfessor for a count for each of
' twelve months and multiplies it by a per-class factor from ServicoUtil. The month/year lists and
' the factor dictionary are built once and shared by every branch.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Bcl
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports MilaLia.Core.Enums

Imports SubSonic

Imports System.ServiceModel

Imports System.Web.Services
Imports ServiceStack.Text

Imports System.Collections.Generic

Namespace DAL

Partial Public Class ImpressoesService

    ''' <summary>
    ''' Dada um conjunto de parametres, 
    ''' devolve uma tabela com o mapa 45 de impressões
    ''' </summary>
    ''' <param name="IDCargo">Dentro da nossa definição de cargos</param>
    ''' <param name="IDEscola">Escola em causa</param>
    ''' <returns>Um DATATABLE para um GRID</returns>
    Public Function ImprimirMapa45(ByVal IDCargo As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As DataTable

        ' Built once for the school and handed to every per-class lookup below, so the factor
        ' source is not rebuilt for each result row.
        Dim MinutosTempoLectivo As System.Collections.Generic.Dictionary(Of Integer, Double)
        Dim ds As DataSet
        Dim dt_result As New DataTable

        ds = New DataSet
        Dim meses As New List(Of Integer)
        Dim anos As New List(Of Integer)

        MinutosTempoLectivo = ServicoUtil.ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)

        ' Column order matters because rows are later added positionally from dr_result: name,
        ' class, then a count/value pair per month (T1,H1 … T12,H12), then the two totals, 28
        ' columns in all.
        dt_result.Columns.Add("Nome", GetType(String))
        dt_result.Columns.Add("Turma", GetType(String))

        ' T1/H1 belong to the first entry of meses, which is September, not January: T4 is month
        ' 12 of AnoLectivo, T5 is month 1 of AnoLectivo+1 and T12 is month 8 of AnoLectivo+1.
        For iCol As Integer = 1 To 12 Step 1
            dt_result.Columns.Add("T" + iCol.ToString + "", GetType(Double))
            dt_result.Columns.Add("H" + iCol.ToString + "", GetType(Double))
        Next

        dt_result.Columns.Add("TTotal", GetType(Double))
        dt_result.Columns.Add("HTotal", GetType(Double))


        dt_result.AcceptChanges()

        ' meses and anos are parallel lists read by the same index, so for AnoLectivo = Y they
        ' hold (9,Y)…(12,Y) followed by (1,Y+1)…(8,Y+1), twelve pairs.
        For i As Integer = 9 To 12 Step 1
            meses.Add(i)
            anos.Add(AnoLectivo)
        Next

        For i As Integer = 1 To 8 Step 1
            meses.Add(i)
            anos.Add(AnoLectivo + 1)
        Next

        ' Groups every selected column, so each distinct class/director teacher/summary
        ' teacher/type combination becomes one row. Classes are limited to AnoLectivo through a
        ' subquery, and IDProfessor comes from the class's director column.
        If IDCargo = 1 Then
            ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                      New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                      New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                      New Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, "IDProfessor", AggregateFunction.GroupBy),
                      New Aggregate(SumarioDTurmaDCurso.Fk_ProfessorColumn, AggregateFunction.GroupBy),
                      New Aggregate(SumarioDTurmaDCurso.TipoSumarioColumn, AggregateFunction.GroupBy)).From(SumarioDTurmaDCurso.Schema).
                          InnerJoin(Turma.Fk_ProfessorDirectorTurmaColumn, SumarioDTurmaDCurso.Fk_ProfessorColumn).
                          Where(SumarioDTurmaDCurso.Columns.TipoSumario).IsEqualTo("DT").And(Turma.Columns.Pk_Turma).In(DB.Select(Turma.Columns.Pk_Turma).From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)).ExecuteDataSet()

            ' Collects the distinct teacher ids so all teachers can be loaded in a single query
            ' instead of one per row.
            Dim cur_prof As List(Of Integer) = ds.Tables(0).Distinct("IDProfessor").ToList

            ' When no rows came back, {0} is passed in place of the empty list so the IN clause
            ' still receives a value.
            Dim list_prof As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, IIf(cur_prof.Count = 0, {0}.ToList, cur_prof)).Load.GetList

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim dr_result As New List(Of String)
                Dim strTurma As String = ""
                Dim Minutos As Double = 0
                Dim Sumarios As Integer = 0

                Dim dProfessor As DALIDENT.Professor

                ' IDProfessor is read through DataRows.Try with 0 as the fallback value, so a row
                ' without one matches no loaded teacher.
                Dim IDProfessor As Integer = DataRows.[Try](dr, "IDProfessor", 0)

                ' Only IDAno 14, 15 and 16 get a label, for example IDAno 15 with NomeTurma "A"
                ' gives "2(11) A". Any other IDAno leaves the class column empty.
                Select Case CInt(dr("IDAno"))
                    Case 14
                        strTurma = "1(10) " & CStr(dr("NomeTurma"))
                    Case 15
                        strTurma = "2(11) " & CStr(dr("NomeTurma"))
                    Case 16
                        strTurma = "3(12) " & CStr(dr("NomeTurma"))
                End Select
                dProfessor = list_prof.Find(Function(t) t.Pk_Professor = IDProfessor)

                ' Uses the short name when it is non-blank (VB Trim turns Nothing into "").
                ' Otherwise the name is built from the full name by DaNomeReduzido.
                dr_result.Add(If(Trim(dProfessor.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(dProfessor.Nome), dProfessor.NomeReduzido))
                dr_result.Add(strTurma)

                ' The factor is looked up once per class and reused for all twelve months. 0 is
                ' passed as the third argument.
                Dim VFtempoLectivo As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(dr("IDTurma"), MinutosTempoLectivo, 0)

                For i As Integer = 0 To meses.Count - 1 Step 1
                    Dim valsum As Integer = 0
                    Dim valHoras As Double = 0

                    ' Month i's count for this class and teacher uses the year paired with that
                    ' month, so January is counted in AnoLectivo+1.
                    valsum = ServicoProfessor.DaTotalSumariosDoMesDirectorTurma(anos(i), meses(i), dr("IDTurma"), dr("IDProfessor"))

                    ' Each month's value is rounded to two places before being summed, e.g. 6
                    ' summaries × factor 0.75 gives 4.5. The total is rounded again at the end to
                    ' absorb floating-point drift.
                    valHoras = Math.Round(valsum * VFtempoLectivo, 2)

                    Sumarios += valsum
                    Minutos += valHoras

                    ' dr_result holds strings, so numbers are stored as text here and turned back
                    ' into the Double column type when the row is added.
                    dr_result.Add(valsum)
                    dr_result.Add(valHoras)
                Next

                dr_result.Add(Sumarios)
                dr_result.Add(Math.Round(Minutos, 2))

                ' Class/teacher combinations with no summaries in any of the twelve months are
                ' left out of the grid.
                If Sumarios <> 0 Then
                    dt_result.Rows.Add(dr_result.ToArray)
                End If
            Next
        End If

        ' Same flow as branch 1, but it matches through the class's course director column, keeps
        ' only "DC" summaries and counts with DaTotalSumariosDoMesDirectorCurso.
        If IDCargo = 2 Then
            ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                           New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                           New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                           New Aggregate(Turma.Fk_ProfessorDirectorCursoColumn, "IDProfessor", AggregateFunction.GroupBy),
                           New Aggregate(SumarioDTurmaDCurso.Fk_ProfessorColumn, AggregateFunction.GroupBy),
                           New Aggregate(SumarioDTurmaDCurso.TipoSumarioColumn, AggregateFunction.GroupBy)).From(SumarioDTurmaDCurso.Schema).
                    InnerJoin(Turma.Fk_ProfessorDirectorCursoColumn, SumarioDTurmaDCurso.Fk_ProfessorColumn).
                    Where(SumarioDTurmaDCurso.Columns.TipoSumario).IsEqualTo("DC").And(Turma.Columns.Pk_Turma).In(DB.Select(Turma.Columns.Pk_Turma).From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)).ExecuteDataSet()

            Dim cur_prof As List(Of Integer) = ds.Tables(0).Distinct("IDProfessor").ToList

            Dim list_prof As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, IIf(cur_prof.Count = 0, {0}.ToList, cur_prof)).Load.GetList

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim dr_result As New List(Of String)
                Dim strTurma As String = ""
                Dim Minutos As Double = 0
                Dim Sumarios As Integer = 0

                Dim dProfessor As DALIDENT.Professor

                Dim IDProfessor As Integer = DataRows.[Try](dr, "IDProfessor", 0)

                Select Case CInt(dr("IDAno"))
                    Case 14
                        strTurma = "1(10) " & CStr(dr("NomeTurma"))
                    Case 15
                        strTurma = "2(11) " & CStr(dr("NomeTurma"))
                    Case 16
                        strTurma = "3(12) " & CStr(dr("NomeTurma"))
                End Select
                dProfessor = list_prof.Find(Function(t) t.Pk_Professor = IDProfessor)

                dr_result.Add(If(Trim(dProfessor.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(dProfessor.Nome), dProfessor.NomeReduzido))
                dr_result.Add(strTurma)

                ' The per-class factor is looked up once here and applied to every month below.
                Dim VFTempoLectivo As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(dr("IDTurma"), MinutosTempoLectivo, 0)

                For i As Integer = 0 To meses.Count - 1 Step 1
                    Dim valsum As Integer = 0
                    Dim valHoras As Double = 0

                    ' Month i's course-director count uses the year paired with that month in
                    ' anos.
                    valsum = ServicoProfessor.DaTotalSumariosDoMesDirectorCurso(anos(i), meses(i), dr("IDTurma"), dr("IDProfessor"))

                    valHoras = Math.Round(valsum * VFTempoLectivo, 2)

                    Sumarios += valsum
                    Minutos += valHoras

                    dr_result.Add(valsum)
                    dr_result.Add(valHoras)
                Next

                dr_result.Add(Sumarios)
                dr_result.Add(Math.Round(Minutos, 2))
                ' Rows whose twelve-month count totals zero are not added.
                If Sumarios <> 0 Then
                    dt_result.Rows.Add(dr_result.ToArray)
                End If
            Next
        End If

        ' Starts from FCT enrolments joined to their class and filters directly on the class's
        ' AnoLectivo. Grouping collapses the enrolments sharing a class and supervising teacher
        ' into one row, and there is no summary-type filter here.
        If IDCargo = 3 Then
            ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                   New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                   New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                   New Aggregate(MatriculaAlunoFCT.Fk_ProfessorOrientadorColumn, "IDProfessor", AggregateFunction.GroupBy),
                   New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(MatriculaAlunoFCT.Schema).
                   InnerJoin(Turma.Pk_TurmaColumn, MatriculaAlunoFCT.Fk_TurmaColumn).
                   Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet()

            Dim cur_prof As List(Of Integer) = ds.Tables(0).Distinct("IDProfessor").ToList

            Dim list_prof As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, IIf(cur_prof.Count = 0, {0}.ToList, cur_prof)).Load.GetList

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim dr_result As New List(Of String)
                Dim strTurma As String = ""
                Dim Minutos As Double = 0
                Dim Sumarios As Integer = 0

                Dim dProfessor As DALIDENT.Professor
                Dim IDProfessor As Integer = DataRows.[Try](dr, "IDProfessor", 0)

                Select Case CInt(dr("IDAno"))
                    Case 14
                        strTurma = "1(10) " & CStr(dr("NomeTurma"))
                    Case 15
                        strTurma = "2(11) " & CStr(dr("NomeTurma"))
                    Case 16
                        strTurma = "3(12) " & CStr(dr("NomeTurma"))
                End Select

                dProfessor = list_prof.Find(Function(t) t.Pk_Professor = IDProfessor)
                ' Rows whose teacher is not in the loaded list are skipped before anything is
                ' added, so the short name below is never read from Nothing.
                If dProfessor Is Nothing Then
                    Continue For
                End If

                dr_result.Add(If(Trim(dProfessor.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(dProfessor.Nome), dProfessor.NomeReduzido))
                dr_result.Add(strTurma)
                ' The same per-class factor lookup as the director branches, applied here to FCT
                ' counts.
                Dim VFTempolectivo As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(dr("IDTurma"), MinutosTempoLectivo, 0)
                For i As Integer = 0 To meses.Count - 1 Step 1
                    Dim valsum As Integer = 0
                    Dim valHoras As Double = 0

                    ' Month i's count comes from the FCT counter with the year paired to that
                    ' month.
                    valsum = ServicoProfessor.DaTotalSumariosDoMesFCT(anos(i), meses(i), dr("IDTurma"), dr("IDProfessor"))

                    valHoras = Math.Round(valsum * VFTempolectivo, 2)

                    Sumarios += valsum
                    Minutos += valHoras

                    dr_result.Add(valsum)
                    dr_result.Add(valHoras)
                Next
                dr_result.Add(Sumarios)
                dr_result.Add(Math.Round(Minutos, 2))

                ' As in the other branches, a zero total over all months drops the row.
                If Sumarios <> 0 Then
                    dt_result.Rows.Add(dr_result.ToArray)
                End If
            Next
        End If

        ' Mirrors the FCT branch on PAP enrolments and the PAP monthly counter, but reads
        ' NomeTurma through DataRows.Try with "" as its fallback.
        If IDCargo = 4 Then 'PAP

            ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                   New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                   New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                   New Aggregate(MatriculaAlunoPAP.Fk_ProfessorOrientadorColumn, "IDProfessor", AggregateFunction.GroupBy),
                   New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(MatriculaAlunoPAP.Schema).
                   InnerJoin(Turma.Pk_TurmaColumn, MatriculaAlunoPAP.Fk_TurmaColumn).
                   Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet()

            Dim cur_prof As List(Of Integer) = ds.Tables(0).Distinct("IDProfessor").ToList

            Dim list_prof As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, IIf(cur_prof.Count = 0, {0}.ToList, cur_prof)).Load.GetList

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim dr_result As New List(Of String)

                Dim strTurma As String = ""
                Dim Minutos As Double = 0
                Dim Sumarios As Integer = 0

                Dim dProfessor As DALIDENT.Professor
                ' A teacher id missing from the row falls back to 0, which the lookup below does
                ' not find, so the row is skipped.
                Dim IDProfessor As Integer = DataRows.[Try](dr, "IDProfessor", 0)

                Select Case CInt(dr("IDAno"))
                    Case 14
                        strTurma = "1(10) " + DataRows.[Try](Of String)(dr, "NomeTurma", "")
                    Case 15
                        strTurma = "2(11) " + DataRows.[Try](Of String)(dr, "NomeTurma", "")
                    Case 16
                        strTurma = "3(12) " + DataRows.[Try](Of String)(dr, "NomeTurma", "")
                End Select

                dProfessor = list_prof.Find(Function(t) t.Pk_Professor = IDProfessor)
                ' Teachers not returned by the single load are skipped rather than producing a row
                ' without a name.
                If dProfessor Is Nothing Then
                    Continue For
                End If

                dr_result.Add(If(Trim(dProfessor.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(dProfessor.Nome), dProfessor.NomeReduzido))
                dr_result.Add(strTurma)
                Dim VFTempoLectivo As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(dr("IDTurma"), MinutosTempoLectivo, 0)
                For i As Integer = 0 To meses.Count - 1 Step 1
                    Dim valsum As Integer = 0
                    Dim valHoras As Double = 0

                    ' Month i's PAP count for this class and supervising teacher uses the year
                    ' paired with that month.
                    valsum = ServicoProfessor.DaTotalSumariosDoMesPAP(anos(i), meses(i), dr("IDTurma"), dr("IDProfessor"))

                    valHoras = Math.Round(valsum * VFTempoLectivo, 2)

                    Sumarios += valsum
                    Minutos += valHoras
                    dr_result.Add(valsum)
                    dr_result.Add(valHoras)
                Next
                dr_result.Add(Sumarios)
                dr_result.Add(Math.Round(Minutos, 2))
                ' Only rows with at least one PAP summary across the twelve months reach the grid.
                If Sumarios <> 0 Then
                    dt_result.Rows.Add(dr_result.ToArray)
                End If
            Next
        End If

        ' For an IDCargo other than 1 to 4 no branch runs, so the table comes back with its 28
        ' columns and no rows.
        Return dt_result
    End Function


End Class

End Namespace
