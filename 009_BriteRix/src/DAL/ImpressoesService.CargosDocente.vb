' Builds a teacher's yearly map of class summaries logged in four roles, labelled DT, DC, FCT and
' PAP, as one DataTable with a count and a value for each month of the school year. Four queries
' run in turn, each filtered in memory to the requested AnoLectivo, and each is followed by a loop
' that appends one row per class to the same table. The month order and the school's formula
' dictionary are computed once and shared by all four sections. Monthly counts come from
' ServicoProfessor, and each count is multiplied by a per-class factor from ServicoUtil to give
' the value.
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Ext.SubSonicEXT
Imports MilaLia.Database.Tables
Imports BriteRix.GalmelioProfissional
Imports System.Web


Namespace DAL

    Partial Public Class ImpressoesService


        ''' <summary>
        ''' Returns a table whose columns are Cargo, Turma, then T and H pairs for twelve months,
        ''' then TTotal and HTotal. Rows are added in section order DT, DC, FCT, PAP. If no query
        ''' yields a row for the year, the result keeps all its columns but has no rows.
        ''' </summary>
        Public Function ImprimirMapa46(IDProfessor As Integer, AnoLectivo As Integer, IDEscola As Integer) As DataTable
            Dim ValoresFormulasDaEscola As Dictionary(Of Integer, Double)
            Dim DS As New DataSet
            Dim DT As New DataTable
            Dim lstMeses As New List(Of Integer)
            Dim lstAnosLectivos As New List(Of Integer)
            ' Built once for IDEscola so that each class lookup below reads from this dictionary
            ' instead of rebuilding it.
            ValoresFormulasDaEscola = ServicoUtil.ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)
            DT.Columns.Add("Cargo", GetType(String))
            DT.Columns.Add("Turma", GetType(String))
            ' Columns are interleaved as T1, H1, T2, H2 and so on, because each row array is
            ' filled positionally with count and value pairs. The number is the position in the
            ' school year, not the calendar month, so T1 holds September.
            For i As Integer = 1 To 12
                DT.Columns.Add("T" & i & "", GetType(Double))
                DT.Columns.Add("H" & i & "", GetType(Double))
            Next
            DT.Columns.Add("TTotal", GetType(Double))
            DT.Columns.Add("HTotal", GetType(Double))
            DT.AcceptChanges()
            ' These two parallel lists map each school-year position to a calendar month and year.
            ' For AnoLectivo N, positions 1 to 4 are months 9 to 12 of N and positions 5 to 12 are
            ' months 1 to 8 of N+1.
            For i As Integer = 9 To 12
                lstMeses.Add(i)
                lstAnosLectivos.Add(AnoLectivo)
            Next
            For i As Integer = 1 To 8
                lstMeses.Add(i)
                lstAnosLectivos.Add(AnoLectivo + 1)
            Next

            'Consultar Turmas em que o Prof é Director da Turma  (DT-Director de Turma)

            DS = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy), New Aggregate(SumarioDTurmaDCurso.Fk_ProfessorColumn, AggregateFunction.GroupBy), New Aggregate(SumarioDTurmaDCurso.TipoSumarioColumn, AggregateFunction.GroupBy)).From(SumarioDTurmaDCurso.Schema).InnerJoin(Turma.Fk_ProfessorDirectorTurmaColumn, SumarioDTurmaDCurso.Fk_ProfessorColumn).Where(SumarioDTurmaDCurso.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(SumarioDTurmaDCurso.Columns.TipoSumario).IsEqualTo("DT").ExecuteDataSet

            ' The preceding query joins summaries to classes whose director-of-class professor is
            ' the summary's professor, keeps type "DT", and groups so each class appears once. It
            ' has no year condition, so this DataTable.Select is what limits the rows to
            ' AnoLectivo.
            For Each dr As DataRow In DS.Tables(0).Select("AnoLectivo = " & AnoLectivo & "")
                Dim aValores As New List(Of String)
                Dim Turma As String = ""
                ' Only IDAno 14, 15 and 16 get a prefixed label. Any other value leaves Turma
                ' empty, and the row is still added.
                Select Case CInt(dr("IDAno"))
                    Case 14
                        Turma = "1(10) " & CStr(dr("NomeTurma"))
                    Case 15
                        Turma = "2(11) " & CStr(dr("NomeTurma"))
                    Case 16
                        Turma = "3(12) " & CStr(dr("NomeTurma"))
                End Select
                ' Values go in the column order: role code, class label, twelve count and value
                ' pairs, then the two totals. Numbers are stored as strings in this list and
                ' turned back into Double by the DataTable when the row is added.
                aValores.Add("DT")
                aValores.Add(Turma)
                ' The factor is looked up once per class and applies to every month. The 0.0
                ' argument is passed through to the lookup unchanged.
                Dim ValorFormulaHora As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(CInt(dr("IDTurma")), ValoresFormulasDaEscola, 0.0)
                Dim NumeroSumarios As Integer = 0
                Dim ValorSumarios As Double = 0.0
                Dim TotalSumarios As Double = 0.0
                Dim TotalValorSumarios As Double = 0.0
                ' Each position reads its month and year from the parallel lists. For example, 3
                ' summaries with a factor of 1.5 give a value of 4.5.
                For i = 0 To lstMeses.Count - 1
                    NumeroSumarios = 0
                    ValorSumarios = 0.0
                    NumeroSumarios = ServicoProfessor.DaTotalSumariosDoMesDirectorTurma(lstAnosLectivos(i), lstMeses(i), CInt(dr("IDTurma")), IDProfessor)
                    ' Each monthly value is rounded to two decimals before it is added to the
                    ' running total.
                    ValorSumarios = Math.Round(NumeroSumarios * ValorFormulaHora, 2)
                    TotalSumarios = TotalSumarios + NumeroSumarios
                    TotalValorSumarios = TotalValorSumarios + ValorSumarios
                    aValores.Add(NumeroSumarios)
                    aValores.Add(ValorSumarios)
                Next
                aValores.Add(TotalSumarios)
                ' The total adds up monthly values that are already rounded, then rounds the sum
                ' again to two decimals. TotalSumarios needs no rounding because it adds whole
                ' counts.
                aValores.Add(Math.Round(TotalValorSumarios, 2))
                DT.Rows.Add(aValores.ToArray)
            Next


            'Consultar Turmas em que o Prof é Director do Curso (DC-Director do Curso)
            DS = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy), New Aggregate(SumarioDTurmaDCurso.Fk_ProfessorColumn, AggregateFunction.GroupBy), New Aggregate(SumarioDTurmaDCurso.TipoSumarioColumn, AggregateFunction.GroupBy)).From(SumarioDTurmaDCurso.Schema).InnerJoin(Turma.Fk_ProfessorDirectorCursoColumn, SumarioDTurmaDCurso.Fk_ProfessorColumn).Where(SumarioDTurmaDCurso.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(SumarioDTurmaDCurso.Columns.TipoSumario).IsEqualTo("DC").ExecuteDataSet

            ' The DC section has the same shape as DT. Its query joins on the class's
            ' director-of-course column and filters type "DC".
            For Each dr As DataRow In DS.Tables(0).Select("AnoLectivo = " & AnoLectivo & "")
                Dim aValores As New List(Of String)
                Dim Turma As String = ""
                ' The factor is read here before the label is built. The two steps are
                ' independent, so the order does not change the row.
                Dim ValorFormulaHora As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(CInt(dr("IDTurma")), ValoresFormulasDaEscola, 0.0)
                Select Case CInt(dr("IDAno"))
                    Case 14
                        Turma = "1(10) " & CStr(dr("NomeTurma"))
                    Case 15
                        Turma = "2(11) " & CStr(dr("NomeTurma"))
                    Case 16
                        Turma = "3(12) " & CStr(dr("NomeTurma"))
                End Select
                aValores.Add("DC")
                aValores.Add(Turma)
                Dim NumeroSumarios As Integer = 0
                Dim ValorSumarios As Double = 0.0
                Dim TotalSumarios As Double = 0.0
                Dim TotalValorSumarios As Double = 0.0
                For i = 0 To lstMeses.Count - 1
                    NumeroSumarios = 0
                    ValorSumarios = 0.0
                    ' The counting method is the only per-month difference from the DT loop. It is
                    ' queried with the same year, month, class and professor.
                    NumeroSumarios = ServicoProfessor.DaTotalSumariosDoMesDirectorCurso(lstAnosLectivos(i), lstMeses(i), CInt(dr("IDTurma")), IDProfessor)
                    ValorSumarios = Math.Round(NumeroSumarios * ValorFormulaHora, 2)
                    TotalSumarios = TotalSumarios + NumeroSumarios
                    TotalValorSumarios = TotalValorSumarios + ValorSumarios
                    aValores.Add(NumeroSumarios)
                    aValores.Add(ValorSumarios)
                Next
                aValores.Add(TotalSumarios)
                aValores.Add(Math.Round(TotalValorSumarios, 2))
                DT.Rows.Add(aValores.ToArray)
            Next


            'Consultar Turmas FCT (FCT-Orientador da FCT)
            DS = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoFCT.Fk_ProfessorOrientadorColumn, AggregateFunction.GroupBy)).From(MatriculaAlunoFCT.Schema).InnerJoin(Turma.Pk_TurmaColumn, MatriculaAlunoFCT.Fk_TurmaColumn).Where(MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador).IsEqualTo(IDProfessor).ExecuteDataSet

            ' The preceding query reads FCT enrolments joined to their class where this professor
            ' is the orientador, with no summary-type filter. Grouping by class collapses the many
            ' enrolments of one class into a single row.
            For Each Matricula As DataRow In DS.Tables(0).Select("AnoLectivo = " & AnoLectivo & "")
                Dim aValores As New List(Of String)
                Dim Turma As String = ""
                Dim ValorFormulaHora As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(CInt(Matricula("IDTurma")), ValoresFormulasDaEscola, 0.0)
                Select Case CInt(Matricula("IDAno"))
                    Case 14
                        Turma = "1(10) " & CStr(Matricula("NomeTurma"))
                    Case 15
                        Turma = "2(11) " & CStr(Matricula("NomeTurma"))
                    Case 16
                        Turma = "3(12) " & CStr(Matricula("NomeTurma"))
                End Select
                aValores.Add("FCT")
                aValores.Add(Turma)
                Dim NumeroSumarios As Integer = 0
                Dim ValorSumarios As Double = 0.0
                Dim TotalSumarios As Double = 0.0
                Dim TotalValorSumarios As Double = 0.0

                For i = 0 To lstMeses.Count - 1
                    NumeroSumarios = 0
                    ValorSumarios = 0.0
                    ' The monthly FCT count comes from its own counting method. Values and totals
                    ' are then computed exactly as in the other sections.
                    NumeroSumarios = ServicoProfessor.DaTotalSumariosDoMesFCT(lstAnosLectivos(i), lstMeses(i), CInt(Matricula("IDTurma")), IDProfessor)
                    ValorSumarios = Math.Round(NumeroSumarios * ValorFormulaHora, 2)
                    TotalSumarios = TotalSumarios + NumeroSumarios
                    TotalValorSumarios = TotalValorSumarios + ValorSumarios
                    aValores.Add(NumeroSumarios)
                    aValores.Add(ValorSumarios)
                Next

                aValores.Add(TotalSumarios)
                aValores.Add(Math.Round(TotalValorSumarios, 2))
                DT.Rows.Add(aValores.ToArray)


            Next


            'Consultar Turmas PAP (PAP-Orientador da PAP)
            DS = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoPAP.Fk_ProfessorOrientadorColumn, AggregateFunction.GroupBy)).From(MatriculaAlunoPAP.Schema).InnerJoin(Turma.Pk_TurmaColumn, MatriculaAlunoPAP.Fk_TurmaColumn).Where(MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador).IsEqualTo(IDProfessor).ExecuteDataSet


            ' The PAP section works like the FCT one, starting from PAP enrolments where this
            ' professor is the orientador. Grouping again gives one row per class.
            For Each Matricula As DataRow In DS.Tables(0).Select("AnoLectivo = " & AnoLectivo & "")
                Dim aValores As New List(Of String)
                Dim Turma As String = ""

                Dim ValorFormulaHora As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(CInt(Matricula("IDTurma")), ValoresFormulasDaEscola, 0.0)
                Select Case CInt(Matricula("IDAno"))
                    Case 14
                        Turma = "1(10) " & CStr(Matricula("NomeTurma"))
                    Case 15
                        Turma = "2(11) " & CStr(Matricula("NomeTurma"))
                    Case 16
                        Turma = "3(12) " & CStr(Matricula("NomeTurma"))
                End Select
                aValores.Add("PAP")
                aValores.Add(Turma)

                Dim NumeroSumarios As Integer = 0
                Dim ValorSumarios As Double = 0.0
                Dim TotalSumarios As Double = 0.0
                Dim TotalValorSumarios As Double = 0.0
                For i = 0 To lstMeses.Count - 1
                    NumeroSumarios = 0
                    ValorSumarios = 0.0
                    ' The monthly count comes from the PAP counting method, and the result feeds
                    ' the same rounding and totals as the other sections.
                    NumeroSumarios = ServicoProfessor.DaTotalSumariosDoMesPAP(lstAnosLectivos(i), lstMeses(i), CInt(Matricula("IDTurma")), IDProfessor)
                    ValorSumarios = Math.Round(NumeroSumarios * ValorFormulaHora, 2)
                    TotalSumarios = TotalSumarios + NumeroSumarios
                    TotalValorSumarios = TotalValorSumarios + ValorSumarios
                    aValores.Add(NumeroSumarios)
                    aValores.Add(ValorSumarios)
                Next

                aValores.Add(TotalSumarios)
                aValores.Add(Math.Round(TotalValorSumarios, 2))
                DT.Rows.Add(aValores.ToArray)


            Next

            ' The table holds all four sections in the order they were appended.
            Return DT

        End Function


    End Class

End Namespace
