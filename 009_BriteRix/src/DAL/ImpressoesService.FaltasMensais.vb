' Builds report tables for one class, laying out monthly student figures and monthly teacher
' figures. Both methods read the class's AnoLectivo: months 9 to 12 fall in that calendar year and
' later months fall in the next. ImprimirMapa061 calls ImprimirHorasAlunosDiario once per month of
' the chosen half and places each student's monthly results side by side in a fixed 25-column
' table, ending with totals. ImprimirRelacaoHorasDocentesAnual instead queries ProfessorSumario
' directly through SubSonic, counts each teacher's records for each of twelve months and turns
' each count into hours with the multiplier. In both methods, values are placed by position, so
' the order of the appends must match the order of the columns.
Imports SubSonic

Namespace DAL
Partial Public Class ImpressoesService

#Region "Imprimir Mapa 061"

    ''' <summary>
    ''' Returns one row per student. For each month, T is the month's Total divided by
    ''' ValorFormulaParaMinutosTempoLectivo and stored as a whole number, H is the Total itself and
    ''' D is DisAReceber. IDMeses 1 covers months 9 to 12 and fills groups 5 to 7 with zeros.
    ''' IDMeses 2 covers months 1 to 7. Any other value returns the table with its columns but no
    ''' rows.
    ''' </summary>
    Public Function ImprimirMapa061(ByVal IDTurma As Integer, ByVal IDMeses As Integer, ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal MinimoHorasSR As Double, ByVal IncluirFaltasRecuperadas As Boolean) As DataTable

        Dim AnoLect As Integer

        ' Fixed layout: the name, seven month groups of T, H and D, then TTotal, HTotal and
        ' DTotal, which makes 25 columns. Saida must fill them in exactly this order.
        Dim dtFinal As New DataTable
        Dim dt1 As New DataTable
        Dim dt2 As New DataTable
        Dim dt3 As New DataTable
        Dim dt4 As New DataTable
        Dim dt5 As New DataTable
        Dim dt6 As New DataTable
        Dim dt7 As New DataTable
        Dim dt9 As New DataTable
        Dim dt10 As New DataTable
        Dim dt11 As New DataTable
        Dim dt12 As New DataTable

        dtFinal.Columns.Add("Aluno", GetType(String))
        dtFinal.Columns.Add("T1", GetType(Double))
        dtFinal.Columns.Add("H1", GetType(Double))
        dtFinal.Columns.Add("D1", GetType(Double))
        dtFinal.Columns.Add("T2", GetType(Double))
        dtFinal.Columns.Add("H2", GetType(Double))
        dtFinal.Columns.Add("D2", GetType(Double))
        dtFinal.Columns.Add("T3", GetType(Double))
        dtFinal.Columns.Add("H3", GetType(Double))
        dtFinal.Columns.Add("D3", GetType(Double))
        dtFinal.Columns.Add("T4", GetType(Double))
        dtFinal.Columns.Add("H4", GetType(Double))
        dtFinal.Columns.Add("D4", GetType(Double))
        dtFinal.Columns.Add("T5", GetType(Double))
        dtFinal.Columns.Add("H5", GetType(Double))
        dtFinal.Columns.Add("D5", GetType(Double))
        dtFinal.Columns.Add("T6", GetType(Double))
        dtFinal.Columns.Add("H6", GetType(Double))
        dtFinal.Columns.Add("D6", GetType(Double))
        dtFinal.Columns.Add("T7", GetType(Double))
        dtFinal.Columns.Add("H7", GetType(Double))
        dtFinal.Columns.Add("D7", GetType(Double))
        dtFinal.Columns.Add("TTotal", GetType(Double))
        dtFinal.Columns.Add("HTotal", GetType(Double))
        dtFinal.Columns.Add("DTotal", GetType(Double))
        dtFinal.AcceptChanges()

        ' The class is loaded only to read its AnoLectivo, which sets the calendar year of every
        ' month requested below.
        Dim t As New Turma(IDTurma)

        AnoLect = t.AnoLectivo

        Dim AnoActual As Integer = 0
        Dim dasMeses As New List(Of String)

        ' IDMeses 1 (September to December) stays in AnoLectivo itself. Any other value, including
        ' 2 for January to July, moves to the following calendar year, so AnoLectivo N gives N +
        ' 1.
        Select Case IDMeses

            Case 1

                AnoActual = AnoLect

            Case Else

                AnoActual = AnoLect + 1

        End Select

        Dim IDMesesNovos As New List(Of Integer)
        ' Only IDMeses 1 and 2 have branches. For any other value, no month is fetched and the
        ' table comes back empty.
        Select Case IDMeses

            Case 1 'Setembro a Dezembro

                IDMesesNovos.Add(9)

                'Setembro
                dasMeses = ServicoUtil.ConstroiListaDiasMes(9, AnoActual, True)
                ' Each month is fetched on its own with the same options. The day list is rebuilt
                ' for that month and year just before the call and passed along with it.
                dt9 = ImprimirHorasAlunosDiario(IDTurma, 9, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(10)

                'Outubro
                dasMeses = ServicoUtil.ConstroiListaDiasMes(10, AnoActual, True)
                dt10 = ImprimirHorasAlunosDiario(IDTurma, 10, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(11)

                'Novembro
                dasMeses = ServicoUtil.ConstroiListaDiasMes(11, AnoActual, True)
                dt11 = ImprimirHorasAlunosDiario(IDTurma, 11, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(12)

                'Dezembro
                dasMeses = ServicoUtil.ConstroiListaDiasMes(12, AnoActual, True)
                dt12 = ImprimirHorasAlunosDiario(IDTurma, 12, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                ' Students come only from the September table. A student with no row there gets no
                ' output row, whatever the later months hold.
                For Each r As DataRow In dt9.Rows

                    ' Saida is a List(Of String), so the numbers added below become text here. The
                    ' Double-typed columns convert them back when the row is added.
                    Dim Saida As New List(Of String)
                    Dim An As String = ""
                    Dim DiasFaltaTotal As Integer = 0
                    Dim DecHoraTotal As Double = 0
                    Dim DiasReceberTotal As Integer = 0

                    Dim DecHora As Double = 0
                    Dim DiasFalta As Integer = 0
                    Dim DiasReceber As Integer = 0

                    ' A null name becomes an empty string in the Aluno column rather than DBNull.
                    If r("NomeAluno") IsNot DBNull.Value Then

                        An = r("NomeAluno")

                    End If

                    Saida.Add(An)

                    DecHora = r("Total")

                    ' Assigning the Double quotient to an Integer rounds to the nearest whole
                    ' number, and halves go to the even neighbour. With a multiplier of 45, a
                    ' Total of 100 gives 2.22, stored as 2, and a Total of 112.5 gives 2.5, also
                    ' stored as 2. A zero multiplier yields Infinity or NaN, which the Integer
                    ' conversion rejects with an OverflowException.
                    DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                    ' DisAReceber is read as a whole number and only summed; nothing is derived
                    ' from it.
                    DiasReceber = r("DisAReceber")

                    'Totais

                    DecHoraTotal += DecHora

                    ' The day total adds the already rounded monthly values, so it can differ from
                    ' the hour total divided by the multiplier. Two months of 2.5 give 2 + 2 = 4,
                    ' not 5.
                    DiasFaltaTotal += DiasFalta

                    DiasReceberTotal += DiasReceber

                    'Add
                    Saida.Add(DiasFalta)
                    Saida.Add(DecHora)
                    Saida.Add(DiasReceber)

                    ' Finds the current student in the October table by IDAluno. Each matching row
                    ' appends three values, so one row per student keeps every later value in its
                    ' own column.
                    For Each r1 As DataRow In dt10.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    ' November fills group 3 in the same way, matched by the same IDAluno filter.
                    For Each r1 As DataRow In dt11.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    ' December fills group 4 (T4, H4, D4), the last month of this half.
                    For Each r1 As DataRow In dt12.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    ' This half has only four months, so groups 5 to 7 get zeros to keep the
                    ' totals in the last three columns. The count is 1 name, 12 month values, 9
                    ' zeros and 3 totals, which makes 25.
                    For i As Integer = 5 To 7

                        Saida.Add("0")
                        Saida.Add("0")
                        Saida.Add("0")

                    Next


                    Saida.Add(DiasFaltaTotal)
                    ' Only the hour total is rounded to two decimals; the monthly H values are
                    ' written as returned.
                    Saida.Add(Math.Round(DecHoraTotal, 2))
                    Saida.Add(DiasReceberTotal)

                    ' Array positions map to columns by order, so the first value is Aluno and the
                    ' last three are TTotal, HTotal and DTotal.
                    dtFinal.Rows.Add(Saida.ToArray)

                Next

                ' Marks the added rows as unchanged, so the returned table reports no pending
                ' changes.
                dtFinal.AcceptChanges()

            ' January to July all use AnoActual, which is AnoLectivo + 1 here. These seven months
            ' fill every group, so no padding is needed.
            Case 2  'Janeiro a Julho

                IDMesesNovos.Add(1)

                'Janeiro
                dasMeses = ServicoUtil.ConstroiListaDiasMes(1, AnoActual, True)
                dt1 = ImprimirHorasAlunosDiario(IDTurma, 1, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(2)

                'Fevereiro
                dasMeses = ServicoUtil.ConstroiListaDiasMes(2, AnoActual, True)
                dt2 = ImprimirHorasAlunosDiario(IDTurma, 2, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(3)

                'Março
                dasMeses = ServicoUtil.ConstroiListaDiasMes(3, AnoActual, True)
                dt3 = ImprimirHorasAlunosDiario(IDTurma, 3, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(4)

                'Abril
                dasMeses = ServicoUtil.ConstroiListaDiasMes(4, AnoActual, True)
                dt4 = ImprimirHorasAlunosDiario(IDTurma, 4, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(5)

                'Maio
                dasMeses = ServicoUtil.ConstroiListaDiasMes(5, AnoActual, True)
                dt5 = ImprimirHorasAlunosDiario(IDTurma, 5, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(6)

                'Junho
                dasMeses = ServicoUtil.ConstroiListaDiasMes(6, AnoActual, True)
                dt6 = ImprimirHorasAlunosDiario(IDTurma, 6, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                IDMesesNovos.Add(7)

                'Julho
                dasMeses = ServicoUtil.ConstroiListaDiasMes(7, AnoActual, True)
                dt7 = ImprimirHorasAlunosDiario(IDTurma, 7, AnoActual, dasMeses, MinimoHorasSR, ValorFormulaParaMinutosTempoLectivo, IncluirFaltasRecuperadas, 0)

                ' As in the other branch, the January table decides which students appear in the
                ' output.
                For Each r As DataRow In dt1.Rows

                    Dim Saida As New List(Of String)
                    Dim An As String = ""
                    Dim DiasFaltaTotal As Integer = 0
                    Dim DecHoraTotal As Double = 0
                    Dim DiasReceberTotal As Integer = 0

                    Dim DecHora As Double = 0
                    Dim DiasFalta As Integer = 0
                    Dim DiasReceber As Integer = 0

                    If r("NomeAluno") IsNot DBNull.Value Then

                        An = r("NomeAluno")

                    End If

                    Saida.Add(An)

                    DecHora = r("Total")

                    DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                    DiasReceber = r("DisAReceber")

                    'Totais

                    DecHoraTotal += DecHora

                    DiasFaltaTotal += DiasFalta

                    DiasReceberTotal += DiasReceber

                    'Add
                    Saida.Add(DiasFalta)
                    Saida.Add(DecHora)
                    Saida.Add(DiasReceber)

                    ' February fills group 2; March to July follow in column order up to T7, H7
                    ' and D7.
                    For Each r1 As DataRow In dt2.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    For Each r1 As DataRow In dt3.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    For Each r1 As DataRow In dt4.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    For Each r1 As DataRow In dt5.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    For Each r1 As DataRow In dt6.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    For Each r1 As DataRow In dt7.Select("IDAluno = " & CInt(r("IDAluno")) & "")

                        DecHora = r1("Total")

                        DiasFalta = DecHora / ValorFormulaParaMinutosTempoLectivo

                        DiasReceber = r1("DisAReceber")

                        'Totais

                        DecHoraTotal += DecHora

                        DiasFaltaTotal += DiasFalta

                        DiasReceberTotal += DiasReceber

                        'Add
                        Saida.Add(DiasFalta)
                        Saida.Add(DecHora)
                        Saida.Add(DiasReceber)

                    Next

                    ' The count is 1 name, 21 month values and 3 totals, which makes 25 columns.
                    Saida.Add(DiasFaltaTotal)
                    Saida.Add(Math.Round(DecHoraTotal, 2))
                    Saida.Add(DiasReceberTotal)

                    dtFinal.Rows.Add(Saida.ToArray)

                Next

                dtFinal.AcceptChanges()

        End Select

        ' With an IDMeses outside 1 and 2, this is still the empty table built above.
        Return dtFinal

    End Function


#End Region

#Region "Imprimir Relação de Horas Docentes Anual"

    ''' <summary>
    ''' Returns one row per teacher of the class for twelve months starting in September. T is the
    ''' number of ProfessorSumario records for that class, teacher and month, and H is that count
    ''' times ValorFormulaParaMinutosTempoLectivo, rounded to two decimals. Yearly totals of both
    ''' come last.
    ''' </summary>
    Public Function ImprimirRelacaoHorasDocentesAnual(ByVal IDTurma As Integer, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable

        Dim AnoLectivo As Integer

        Dim dtFinal As New DataTable

        dtFinal.Columns.Add("Docente", GetType(String))
        dtFinal.Columns.Add("T1", GetType(Double))
        dtFinal.Columns.Add("H1", GetType(Double))
        dtFinal.Columns.Add("T2", GetType(Double))
        dtFinal.Columns.Add("H2", GetType(Double))
        dtFinal.Columns.Add("T3", GetType(Double))
        dtFinal.Columns.Add("H3", GetType(Double))
        dtFinal.Columns.Add("T4", GetType(Double))
        dtFinal.Columns.Add("H4", GetType(Double))
        dtFinal.Columns.Add("T5", GetType(Double))
        dtFinal.Columns.Add("H5", GetType(Double))
        dtFinal.Columns.Add("T6", GetType(Double))
        dtFinal.Columns.Add("H6", GetType(Double))
        dtFinal.Columns.Add("T7", GetType(Double))
        dtFinal.Columns.Add("H7", GetType(Double))
        dtFinal.Columns.Add("T8", GetType(Double))
        dtFinal.Columns.Add("H8", GetType(Double))
        dtFinal.Columns.Add("T9", GetType(Double))
        dtFinal.Columns.Add("H9", GetType(Double))
        dtFinal.Columns.Add("T10", GetType(Double))
        dtFinal.Columns.Add("H10", GetType(Double))
        dtFinal.Columns.Add("T11", GetType(Double))
        dtFinal.Columns.Add("H11", GetType(Double))
        dtFinal.Columns.Add("T12", GetType(Double))
        dtFinal.Columns.Add("H12", GetType(Double))
        dtFinal.Columns.Add("TTotal", GetType(Double))
        dtFinal.Columns.Add("HTotal", GetType(Double))
        dtFinal.AcceptChanges()

        ' The list order is the column order: T1 and H1 are September, T4 and H4 are December, and
        ' T12 and H12 are August.
        Dim IDMesesNovos As New List(Of Integer)

        IDMesesNovos.Add(9)
        IDMesesNovos.Add(10)
        IDMesesNovos.Add(11)
        IDMesesNovos.Add(12)
        IDMesesNovos.Add(1)
        IDMesesNovos.Add(2)
        IDMesesNovos.Add(3)
        IDMesesNovos.Add(4)
        IDMesesNovos.Add(5)
        IDMesesNovos.Add(6)
        IDMesesNovos.Add(7)
        IDMesesNovos.Add(8)

        ' The teacher rows must provide IDProfessor for the query and ProfessorReduzido for the
        ' Docente column.
        Dim dtProfessores As DataTable = ServicoProfessor.DaListaProfessoresTurma(IDTurma)

        Dim t As New Turma(IDTurma)

        AnoLectivo = t.AnoLectivo

        For Each r As DataRow In dtProfessores.Rows

            Dim Saida As New List(Of Double)

            ' TotalT is a whole count of records. TotalH adds the already rounded monthly hours
            ' and is rounded again when the row is written.
            Dim TotalT As Integer = 0
            Dim TotalH As Double = 0

            For lCountIDMesesNovos As Integer = 0 To IDMesesNovos.Count - 1

                Dim AnoLect As Integer = 0

                ' Months 9 to 12 belong to AnoLectivo and months 1 to 8 to the next year, the same
                ' split ImprimirMapa061 uses.
                Select Case IDMesesNovos(lCountIDMesesNovos)

                    Case 9, 10, 11, 12

                        AnoLect = AnoLectivo

                    Case Else

                        AnoLect = AnoLectivo + 1

                End Select

                Dim DecHora As Double
                Dim DiasFalta As Integer

                ' Only the primary key is selected, because the number of returned rows is the
                ' only thing used.
                Dim Sql As String = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement
                ' Filters by class, by teacher, and by the calendar year and month of DataSumario.
                ' Every value is an integer joined directly into the SQL text.
                Sql &= "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & ProfessorSumario.Columns.Fk_Professor & " = " & CInt(r("IDProfessor")) & ") AND (YEAR(" & ProfessorSumario.Columns.DataSumario & ") = " & AnoLect & ") AND (MONTH(" & ProfessorSumario.Columns.DataSumario & ") = " & IDMesesNovos(lCountIDMesesNovos) & ") "
                ' Grouping by the primary key gives one row per record, so the row count below
                ' equals the number of records.
                Sql &= "GROUP BY " & ProfessorSumario.Columns.Pk_ProfessorSumario & ""

                ' Runs one query per teacher per month, which is twelve round trips for each
                ' teacher, on the SubSonicProvider default connection.
                Dim ds As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

                DiasFalta = ds.Tables(0).Rows.Count

                ' For example, 18 records with a multiplier of 0.75 give 13.5 hours.
                DecHora = Math.Round(DiasFalta * ValorFormulaParaMinutosTempoLectivo, 2)

                TotalT += DiasFalta

                TotalH += DecHora

                Saida.Add(DiasFalta)
                Saida.Add(DecHora)

            Next

            ' Saida holds two values for each of the twelve months, 24 in all, so indexes 0 to 23
            ' map directly onto T1 through H12, followed by the two totals.
            dtFinal.Rows.Add(r("ProfessorReduzido"), Saida(0), Saida(1), Saida(2), Saida(3), Saida(4), Saida(5), Saida(6), Saida(7), Saida(8), Saida(9), Saida(10), Saida(11), Saida(12), Saida(13), Saida(14), Saida(15), Saida(16), Saida(17), Saida(18), Saida(19), Saida(20), Saida(21), Saida(22), Saida(23), TotalT, Math.Round(TotalH, 2))

        Next

        ' Marks all teacher rows as unchanged before the table is returned.
        dtFinal.AcceptChanges()

        Return dtFinal

    End Function

#End Region

End Class
End Namespace
