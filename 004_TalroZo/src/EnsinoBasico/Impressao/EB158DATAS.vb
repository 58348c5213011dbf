' Produces attendance maps for a date range, one page per class per calendar month, exported as
' one book. For each class it derives the months the range spans and each month's slice of the
' range. It lists attendance rows through EB158.ListarEntreDatas, sorts them, and copies totals
' into the formula by reflection. Per-student and class counts build up across a class's months;
' only the page for the end month shows them, and earlier pages show "--". If any month yields no
' rows, the whole call returns Nothing.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Reporting
Imports Relatorios.Alunos.EB158AA

Namespace EnsinoBasico.Impressao
Public Class EB158DATAS

    Public Class MyData
        Public Property IDRelatorio As String
        Public Property FK_Turmas As List(Of Integer)
        Public Property AnoLetivo As Integer
        Public Property DataInicio As Date
        Public Property DataTermo As Date
        Public Property OrdenarPautaAlfabeticamente As Boolean
        Public Property NumPautaTurmaProcesso As Boolean
        Public Property Formato As MilaLia.Core.Shared.DownloadContentType
    End Class

    Public Function Imprimir(ByVal data As MyData) As Byte()

        Dim reportBook = New Telerik.Reporting.ReportBook()

        Dim myf = New EB158

        Dim ts = New TurmaService
        For Each idTurma In data.FK_Turmas
            Dim totalPresencas As Integer = 0
            Dim totalFJ As Integer = 0
            Dim totalFI As Integer = 0
            ' Declared inside the class loop, so running totals reset for each class but carry
            ' across its months; keys are student process numbers.
            Dim DadosPresencas As New Dictionary(Of Integer, Integer)
            Dim DadosFJ As New Dictionary(Of Integer, Integer)
            Dim DadosFI As New Dictionary(Of Integer, Integer)

            Dim MesesList As New List(Of Integer)

            ' This is the number of month boundaries crossed, not a month: 15 Oct to 10 Jan gives
            ' 3, so the loop runs from 10 to 13.
            Dim MesInicio As Long = DateDiff(DateInterval.Month, data.DataInicio, data.DataTermo)
            For mes_ As Long = data.DataInicio.Month To data.DataInicio.Month + MesInicio
                Dim m As Long = mes_
                ' Months past December wrap, so the example yields 10, 11, 12, 1.
                If mes_ > 12 Then
                    m = mes_ - 12
                End If
                MesesList.Add(m)
            Next

            For Each mes In MesesList
                Dim anodf As Integer = data.AnoLetivo

                ' The school year starts in September: months 1 to 8 fall in the next calendar
                ' year, e.g. AnoLetivo 2023 and month 1 give 2024.
                If mes < 9 Then
                    anodf = anodf + 1
                End If

                Dim dtini As New Date
                Dim dtfim As New Date

                ' Slices for 15 Oct to 10 Jan: Oct 15 to 31, whole November and December in anodf,
                ' then Jan 1 to 10. When both dates share a month, the whole range is one slice.
                If data.DataInicio.Month = data.DataTermo.Month Then
                    dtini = data.DataInicio
                    dtfim = data.DataTermo

                ElseIf data.DataInicio.Month = mes Then
                    dtini = data.DataInicio
                    dtfim = New Date(data.DataInicio.Year, data.DataInicio.Month, System.DateTime.DaysInMonth(data.DataInicio.Year, mes))

                ElseIf data.DataTermo.Month = mes Then
                    dtini = New Date(data.DataTermo.Year, mes, 1)
                    dtfim = data.DataTermo
                Else

                    dtini = New Date(anodf, mes, 1)
                    dtfim = New Date(anodf, mes, System.DateTime.DaysInMonth(anodf, mes))
                End If

                ' A fresh report and formula per month makes each month its own page.
                Dim rel = New Relatorios.Alunos.EB158AA.Relatorio(data.IDRelatorio)
                Dim myFormula = New Relatorios.Alunos.EB158AA.Formula

                myFormula.Turma = ts.DaNomeTurmaComAno(idTurma)
                ' The header shows the full requested range plus this page's year and zero-padded
                ' month, e.g. "(2024/01)".
                myFormula.Mes_Ano = "MAPA DE FREQUÊNCIA ENTRE {0} E {1} ({2}/{3})".FormatWith(data.DataInicio.To_ddmmyyyy_ZeroPadded(), data.DataTermo.To_ddmmyyyy_ZeroPadded(), anodf, mes.ToString.PadLeft(2, "0"c))

                Dim dt = myf.ListarEntreDatas(idTurma, dtini, dtfim)
                ' Returning here discards pages already built for earlier months and classes.
                If dt.Rows.Count = 0 Then Return Nothing

                ' Alphabetical order takes precedence over process number; otherwise rows sort by
                ' class number.
                If data.OrdenarPautaAlfabeticamente Then
                    dt = dt.Sort("Nome", True).ToTable : dt.AcceptChanges()
                ElseIf data.NumPautaTurmaProcesso Then
                    dt = dt.Sort("NumProc", True).ToTable : dt.AcceptChanges()
                Else
                    dt = dt.Sort("Numero", True).ToTable : dt.AcceptChanges()
                End If

                myFormula.LinhasPresenca = dt.ToTypedList(Of Relatorios.Alunos.EB158AA.Formula.Dados)
                rel.SetToReport(myFormula)

                Dim nomesPropriedades = myFormula.GetType().GetProperties().Select(Function(x) x.Name).ToList()

                ' Each TotaisPresencas entry whose key names a writable formula property is
                ' written to it as text; other keys are ignored.
                For Each item As KeyValuePair(Of String, Integer) In myf.TotaisPresencas
                    If nomesPropriedades.Contains(item.Key) Then
                        If myFormula.[GetType]().GetProperty(item.Key).CanWrite Then
                            myFormula.[GetType]().GetProperty(item.Key).SetValue(myFormula, item.Value.ToString(), Nothing)
                        End If
                    End If
                Next

                For Each item In myFormula.LinhasPresenca
                    ' CInt converts the text counts, so these fields must hold numeric text.
                    Calcula(DadosPresencas, item.NumProc, CInt(item.Presencas))
                    Calcula(DadosFI, item.NumProc, CInt(item.FaltasInjustificadas))
                    Calcula(DadosFJ, item.NumProc, CInt(item.FaltasJustificadas))
                    ' Only the end month's page shows running totals: 18 presences in December
                    ' plus 7 in January show 25 on the January page.
                    item.Presencas = If(data.DataTermo.Month = mes, DadosPresencas(item.NumProc).ToString, "--")
                    item.FaltasInjustificadas = If(data.DataTermo.Month = mes, DadosFI(item.NumProc).ToString, "--")
                    item.FaltasJustificadas = If(data.DataTermo.Month = mes, DadosFJ(item.NumProc).ToString, "--")
                Next

                ' These keys must exist in TotaisPresencas, or the dictionary lookup throws.
                totalPresencas += myf.TotaisPresencas("Tpresencas")
                totalFJ += myf.TotaisPresencas("T_FJ")
                totalFI += myf.TotaisPresencas("T_FI")

                ' These run after the reflection copy and replace any value it set for T_FI and
                ' T_FJ.
                myFormula.Tpresenca = CStr(If(data.DataTermo.Month = mes, CObj(totalPresencas), "--"))
                myFormula.T_FI = CStr(If(data.DataTermo.Month = mes, CObj(totalFI), "--"))
                myFormula.T_FJ = CStr(If(data.DataTermo.Month = mes, CObj(totalFJ), "--"))

                myFormula.Professor = ts.DaDadosDirectorTurma(idTurma).Nome

                ' Bound again so the report gets the rows and totals changed since the bind above.
                rel.SetToReport(myFormula)
                reportBook.AddPage(rel)
            Next
        Next

        Return reportBook.Export(data.Formato)
    End Function
    ''' <summary>
    ''' Adds valor to the entry for chave, or creates it with valor when the key is new.
    ''' </summary>
    Private Sub Calcula(ByRef dic As Dictionary(Of Integer, Integer), chave As Integer, valor As Integer)
        If dic.ContainsKey(chave) Then
            dic(chave) += valor
        Else
            dic.Add(chave, valor)
        End If

    End Sub
End Class
End Namespace
