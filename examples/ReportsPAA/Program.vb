Imports System.Collections
Imports System.Data
Imports Relatorios.PAA
Imports Telerik.Reporting

''' <summary>
''' Builds each PAA report from a JSON file of input (see paa.json) and prints what it holds: its
''' sections' text boxes with their values, its table rows and its graph series.
''' </summary>
Module Program

    ''' <summary>
    ''' Input for the PAA_001 report: Main passes Construtor to the report's constructor and then
    ''' hands Linhas to SetToReport.
    ''' </summary>
    Public Class Proposta
        Public Property Construtor As PAA_001.Construtor
        Public Property Linhas As List(Of PAA_001.Formula)
    End Class

    ''' <summary>
    ''' Shape of the JSON input file. A property the JSON leaves out stays Nothing, and Main then
    ''' skips that report. Each report that is present is built and printed in the fixed order of
    ''' Main, not in the order of the file.
    ''' </summary>
    Public Class Entrada
        ''' <summary>When given, the PAA_002 reports are built in class-plan mode for this class.</summary>
        Public Property PlanoTurma As Classes.Construtor
        Public Property Proposta As Proposta
        Public Property Graficos As PAA_002Graficos.formula
        Public Property Per As PAA_002Per.Formula
        Public Property Tabela As PAA_002Tabela.Formula
        Public Property EstruturaArea As PAA_003Tabela_EstruturaArea.Formula
        Public Property Comparacao As PAA_003Grafico_ComparacaoComPeriodosHomologos.formula
        Public Property GlobalPorMomento As PAA_003Grafico_GlobalPorMomentoRealizacao.formula
        Public Property BarrasVerticais As PAA_003Graficos_PeriodosHomologosBarrasVerticais.formula
    End Class

    ''' <summary>
    ''' Returns 2 when there is not exactly one argument, and 0 once every report in the input has
    ''' been printed. Errors from reading or deserializing the file are not caught here.
    ''' </summary>
    Function Main(args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: ReportsPAA.exe input.json")
            Return 2
        End If
        Dim e = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Entrada)(IO.File.ReadAllText(args(0)))
        ' The three PAA_002 reports receive both this flag and the PlanoTurma object, which is
        ' Nothing whenever the flag is False.
        Dim planoTurma = e.PlanoTurma IsNot Nothing

        If e.Proposta IsNot Nothing Then
            Dim r As New PAA_001.relatorio(e.Proposta.Construtor)
            r.SetToReport(e.Proposta.Linhas)
            Print(r)
        End If
        If e.Graficos IsNot Nothing Then
            Dim r As New PAA_002Graficos(planoTurma, e.PlanoTurma)
            r.SetFormula(e.Graficos)
            Print(r)
        End If
        If e.Per IsNot Nothing Then
            Dim r As New PAA_002Per(planoTurma, e.PlanoTurma)
            r.setToReport(e.Per)
            Print(r)
        End If
        If e.Tabela IsNot Nothing Then
            Dim r As New PAA_002Tabela(planoTurma, e.PlanoTurma)
            ' Only the table report gets this extra call in class-plan mode. Its caption joins a
            ' fixed prefix with the class's NomeDaTurma, so a class named 5A gives "Plano de Turma
            ' 5A".
            If planoTurma Then r.AtivarModoPlanoTurma("Plano de Turma " & e.PlanoTurma.NomeDaTurma)
            r.setToReport(e.Tabela)
            Print(r)
        End If
        If e.EstruturaArea IsNot Nothing Then
            Dim r As New PAA_003Tabela_EstruturaArea()
            r.setToReport(e.EstruturaArea)
            Print(r)
        End If
        If e.Comparacao IsNot Nothing Then
            Dim r As New PAA_003Grafico_ComparacaoComPeriodosHomologos()
            r.SetFormula(e.Comparacao)
            Print(r)
        End If
        If e.GlobalPorMomento IsNot Nothing Then
            Dim r As New PAA_003Grafico_GlobalPorMomentoRealizacao()
            r.SetFormula(e.GlobalPorMomento)
            Print(r)
        End If
        If e.BarrasVerticais IsNot Nothing Then
            Dim r As New PAA_003Graficos_PeriodosHomologosBarrasVerticais()
            r.SetFormula(e.BarrasVerticais)
            Print(r)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Turns any data source into a list of records. A DataTable gives its DataRows, and any other
    ''' sequence gives its items. A String is tested first because it is itself an IEnumerable of
    ''' Char and would otherwise split into characters. Anything else, including Nothing, becomes a
    ''' one-element list, so a report with no data source still prints its detail once, with Nothing
    ''' as the record.
    ''' </summary>
    Private Function Records(data As Object) As List(Of Object)
        If TypeOf data Is DataTable Then Return DirectCast(data, DataTable).Rows.Cast(Of Object).ToList()
        If TypeOf data Is IEnumerable AndAlso Not TypeOf data Is String Then Return DirectCast(data, IEnumerable).Cast(Of Object).ToList()
        Return New List(Of Object) From {data}
    End Function

    ''' <summary>
    ''' The result is formatted in the invariant culture, so numbers print with a dot as the decimal
    ''' separator on any machine. A Nothing result becomes an empty string.
    ''' </summary>
    Private Function Eval(expression As String, data As Object, r As Report) As String
        Return Convert.ToString(ExpressionEvaluator.Evaluate(expression, data, r.GetType()), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Prints sections in layout order: page and report headers, then the groups with the detail,
    ''' then report and page footers. A hidden report prints only its title line.
    ''' </summary>
    Private Sub Print(r As Report)
        Console.WriteLine("== " & r.GetType().Name & If(r.Visible, "", " (hidden)") & " ==")
        If Not r.Visible Then Return
        Dim data = Records(r.DataSource)
        Dim sections = r.Items.OfType(Of ReportSectionBase)().ToList()
        ' Headers and footers receive the whole record list as their data, and they keep the order
        ' they have in r.Items.
        For Each s In sections.Where(Function(x) TypeOf x Is PageHeaderSection OrElse TypeOf x Is ReportHeaderSection)
            PrintSection(s, data, r)
        Next
        PrintGroups(r, 0, data)
        For Each s In sections.Where(Function(x) TypeOf x Is ReportFooterSection OrElse TypeOf x Is PageFooterSection)
            PrintSection(s, data, r)
        Next
        Console.WriteLine()
    End Sub

    ''' <summary>The report's groups, outer to inner, then its detail section once per record.</summary>
    Private Sub PrintGroups(r As Report, level As Integer, data As List(Of Object))
        ' The recursion bottoms out when level reaches the group count, which happens at once when
        ' the report has no groups. The detail section then prints once for each record of the
        ' current part.
        If level = r.Groups.Count Then
            Dim detail = r.Items.OfType(Of DetailSection)().FirstOrDefault()
            If detail IsNot Nothing Then
                For Each record In data
                    PrintSection(detail, record, r)
                Next
            End If
            Return
        End If
        Dim g = r.Groups(level)
        ' Only a group's first grouping expression is used, and a group without one keeps all
        ' records as a single part. Records are split by the text of the evaluated expression, and
        ' parts keep first-appearance order: keys "A", "B", "A" give the parts [1st, 3rd] and
        ' [2nd].
        Dim expression = g.Groupings.Select(Function(x) x.Expression).FirstOrDefault()
        Dim parts = If(expression Is Nothing, New List(Of List(Of Object)) From {data},
                       data.GroupBy(Function(x) Eval(expression, x, r)).Select(Function(x) x.ToList()).ToList())
        For Each part In parts
            ' Group headers and footers receive the part's whole record list, not a single record.
            If g.GroupHeader IsNot Nothing Then PrintSection(g.GroupHeader, part, r)
            PrintGroups(r, level + 1, part)
            If g.GroupFooter IsNot Nothing Then PrintSection(g.GroupFooter, part, r)
        Next
    End Sub

    ''' <summary>
    ''' A hidden section still prints its header line, so the output shows that it exists, but its
    ''' items are not printed.
    ''' </summary>
    Private Sub PrintSection(s As ReportSectionBase, data As Object, r As Report)
        Dim hidden = Not s.Visible OrElse Hides(s, data, r)
        Console.WriteLine("  [" & s.GetType().Name & " " & s.Name & "]" & If(hidden, " (hidden)", ""))
        If Not hidden Then PrintItems(s.Items, data, r, "    ")
    End Sub

    ''' <summary>
    ''' True when some conditional rule that turns Visible off has every filter matching the data. A
    ''' rule with no filters matches vacuously, so it always hides the item.
    ''' </summary>
    Private Function Hides(item As ReportItemBase, data As Object, r As Report) As Boolean
        Return item.ConditionalFormatting.Any(Function(f) Not f.Style.Visible AndAlso f.Filters.All(Function(x) x.Matches(data, r.GetType())))
    End Function

    ''' <summary>The colour a matching conditional rule gives the item, if any.</summary>
    Private Function Marks(item As ReportItemBase, data As Object, r As Report) As String
        ' Only the first matching rule that sets a colour counts, and later rules are ignored. Its
        ' colour name is printed in braces, for example " {Red}".
        Dim rule = item.ConditionalFormatting.FirstOrDefault(Function(f) Not f.Style.Color.IsEmpty AndAlso f.Filters.All(Function(x) x.Matches(data, r.GetType())))
        Return If(rule Is Nothing, "", " {" & rule.Style.Color.Name & "}")
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: visibility first, then text, picture, table and graph. Any
    ''' other item is treated as a container, and its children are printed two spaces deeper.
    ''' </summary>
    Private Sub PrintItems(items As IEnumerable(Of ReportItemBase), data As Object, r As Report, indent As String)
        For Each item In items
            If Not item.Visible OrElse Hides(item, data, r) Then
                Console.WriteLine(indent & item.Name & ": (hidden)")
            ElseIf TypeOf item Is TextItemBase Then
                Console.WriteLine(indent & item.Name & ": " & Eval(DirectCast(item, TextItemBase).Value, data, r).Replace(vbCrLf, " ") & Marks(item, data, r))
            ElseIf TypeOf item Is PictureBox Then
                ' A value that is not an Image prints "(no image)"; this includes Nothing and a
                ' non-image object.
                Dim img = TryCast(DirectCast(item, PictureBox).Value, System.Drawing.Image)
                Console.WriteLine(indent & item.Name & ": " & If(img Is Nothing, "(no image)", "image " & img.Width & "x" & img.Height))
            ElseIf TypeOf item Is Table Then
                PrintTable(DirectCast(item, Table), data, r, indent)
            ElseIf TypeOf item Is Graph Then
                ' Graphs are not given the section's data, because PrintGraph reads the graph's
                ' own DataSource.
                PrintGraph(DirectCast(item, Graph), r, indent)
            Else
                Console.WriteLine(indent & item.Name & ":")
                PrintItems(item.Items, data, r, indent & "  ")
            End If
        Next
    End Sub

    ''' <summary>
    ''' The visible column headers, then the body rows: a row whose row group groups by nothing
    ''' repeats for each record of the table's data, any other once for all of them.
    ''' </summary>
    Private Sub PrintTable(t As Table, data As Object, r As Report, indent As String)
        ' Each visible column group's item must be a TextItemBase, because DirectCast throws
        ' otherwise. The header texts are evaluated against the enclosing data, not the table's
        ' own rows.
        Console.WriteLine(indent & t.Name & ": " & String.Join(" | ", t.ColumnGroups.Where(Function(c) c.Visible).Select(Function(c) Eval(DirectCast(c.ReportItem, TextItemBase).Value, data, r))))
        Dim rows = If(t.DataSource Is Nothing, Nothing, Records(t.DataSource))
        For i = 0 To t.Body.Rows.Count - 1
            ' Body row i is paired with RowGroups(i) when that group exists.
            Dim rowGroup = If(i < t.RowGroups.Count, t.RowGroups(i), Nothing)
            Dim perRecord = rows IsNot Nothing AndAlso rowGroup IsNot Nothing AndAlso rowGroup.Groupings.Any(Function(g) g.Expression Is Nothing)
            ' Without its own data source, the table prints each row once against the enclosing
            ' data. With three records, a row whose group has a grouping with no expression prints
            ' three times, once per record. Any other row prints once, with the whole list wrapped
            ' by CObj so that it counts as a single scope.
            Dim scopes As IEnumerable(Of Object) = If(rows Is Nothing, {data}, If(perRecord, rows, {CObj(rows)}))
            For Each scope In scopes
                ' Columns beyond the column-group count are always kept, while hidden column
                ' groups drop their cells and empty cells are skipped.
                Dim cells = Enumerable.Range(0, t.Body.Columns.Count).
                    Where(Function(c) c >= t.ColumnGroups.Count OrElse t.ColumnGroups(c).Visible).
                    Select(Function(c) t.Body(i, c)).Where(Function(c) c IsNot Nothing).
                    Select(Function(c) Eval(DirectCast(c.ReportItem, TextItemBase).Value, scope, r) & Marks(c.ReportItem, scope, r))
                Console.WriteLine(indent & "  | " & String.Join(" | ", cells))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only BarSeries are printed. A polar coordinate system is labelled pie and any other bars,
    ''' and the title is the X axis title, falling back to the Y axis title.
    ''' </summary>
    Private Sub PrintGraph(g As Graph, r As Report, indent As String)
        If g.Series.Count = 0 Then
            Console.WriteLine(indent & g.Name & ": (no series)")
            Return
        End If
        For Each s In g.Series.OfType(Of BarSeries)()
            Dim axes = TryCast(s.CoordinateSystem, CartesianCoordinateSystem)
            Dim title = If(axes Is Nothing, Nothing, If(axes.XAxis.Title, axes.YAxis.Title))
            Console.WriteLine(indent & g.Name & ": " & If(TypeOf s.CoordinateSystem Is PolarCoordinateSystem, "pie", "bars") &
                              If(title Is Nothing, "", " (" & title & ")"))
            Dim category = s.CategoryGroup.Groupings.Select(Function(x) x.Expression).FirstOrDefault()
            Dim serie = s.SeriesGroup.Groupings.Select(Function(x) x.Expression).FirstOrDefault()
            For Each row In Records(g.DataSource)
                Dim keys = {category, serie}.Where(Function(x) x IsNot Nothing).Select(Function(x) Eval(x, row, r))
                ' Each record prints its category and series keys, when those expressions exist,
                ' then the X expression's value, or Y's when X is Nothing.
                Console.WriteLine(indent & "  " & String.Join(" / ", keys) & ": " & Eval(If(s.X, s.Y), row, r))
            Next
        Next
    End Sub
End Module
