''' <summary>
''' Exercises three table reports. PAA_002Tabela binds a designer table to a list of rows.
''' PAA_002Per builds its table at run time from column definitions and positioned cells.
''' PAA_003Tabela_EstruturaArea computes per-row deviations and a pooled total before it binds. Each
''' report is driven through setToReport with a Formula object. The checks cover conditional rules
''' that grey or hide items, an empty table hiding the whole report unless it has notes, and
''' class-plan mode replacing the title and the footer.
''' </summary>
Public Class TabelasTests
    Private Shared Function Linha(mes As String, cancelada As Boolean) As PAA_002Tabela.LinhaTabela
        Return New PAA_002Tabela.LinhaTabela With {.Mes = mes, .Data = "01/" & mes, .Atividade = "A", .AtividadeCancelada = cancelada}
    End Function

    <Fact>
    Public Sub Activity_table_binds_its_rows_and_renames_the_headings_given()
        Dim r As New PAA_002Tabela()
        Dim f As New PAA_002Tabela.Formula With {.Descricao = "PAA", .Tabela = New List(Of PAA_002Tabela.LinhaTabela) From {Linha("Out", False)},
            .CabTabela = New PAA_002Tabela.CabTabela With {.Col1 = "Month", .Col2 = " "}}
        r.setToReport(f)

        Assert.Same(f.Tabela, r.Table1.DataSource)
        ' The table gets the row list itself and the report gets the whole Formula, so expressions
        ' outside the table resolve against the Formula and cell expressions against each row.
        Assert.Same(f, r.DataSource)
        Assert.Equal("Month", r.col1.Value)
        ' Col2 was a single space, yet the heading stays "Data", so blank text does not replace
        ' the designer heading; col3 keeps "Atividade" because no Col3 was set.
        Assert.Equal("Data", r.col2.Value)
        Assert.Equal("Atividade", r.col3.Value)
    End Sub

    <Fact>
    Public Sub Cancelled_rows_grey_their_month_and_date()
        Dim r As New PAA_002Tabela()
        Dim cancelada = Linha("Nov", True)
        Dim feita = Linha("Out", False)
        r.setToReport(New PAA_002Tabela.Formula With {.Tabela = New List(Of PAA_002Tabela.LinhaTabela) From {feita, cancelada}})

        Dim celulas = Enumerable.Range(0, r.Table1.Body.Columns.Count).Select(Function(c) r.Table1.Body(0, c).ReportItem).ToList()
        ' For a given row object, this keeps the cells that have a rule painting text Silver whose
        ' filters all match that row.
        Dim cinzentas = Function(linha As Object) celulas.Where(Function(i) i.ConditionalFormatting.Any(
            Function(f) f.Style.Color = Drawing.Color.Silver AndAlso f.Filters.All(Function(x) x.Matches(linha)))).ToList()
        ' Only the month and date cells, TextBox7 and TextBox8 in column order, turn silver for a
        ' cancelled row; a row that is not cancelled matches no silver rule.
        Assert.Equal({r.TextBox7, r.TextBox8}, cinzentas(cancelada))
        Assert.Empty(cinzentas(feita))
        Assert.Equal("Nov", ExpressionEvaluator.Evaluate(r.TextBox7.Value, cancelada))
    End Sub

    <Fact>
    Public Sub Notes_are_hidden_when_empty()
        Dim r As New PAA_002Tabela()
        Dim semNotas As New PAA_002Tabela.Formula With {.Tabela = New List(Of PAA_002Tabela.LinhaTabela) From {Linha("Out", False)}, .Observacoes = ""}
        Dim comNotas As New PAA_002Tabela.Formula With {.Observacoes = " "}
        ' The footer's hide rule is checked against the Formula, with PAA_002Tabela as the type
        ' holding the functions the filters may call. A one-space note keeps the footer shown, so
        ' only the empty string counts as no notes.
        Assert.True(HiddenByRule(r.ReportFooterSection1, semNotas, GetType(PAA_002Tabela)))
        Assert.False(HiddenByRule(r.ReportFooterSection1, comNotas, GetType(PAA_002Tabela)))
    End Sub

    <Fact>
    Public Sub Without_rows_the_report_hides_unless_it_has_notes()
        Dim vazio As New PAA_002Tabela()
        vazio.setToReport(New PAA_002Tabela.Formula With {.Tabela = New List(Of PAA_002Tabela.LinhaTabela)})
        Assert.False(vazio.Visible)

        Dim comNotas As New PAA_002Tabela()
        ' With notes and no Tabela set, the report stays visible, but its detail section is hidden
        ' and collapsed to zero height.
        comNotas.setToReport(New PAA_002Tabela.Formula With {.Observacoes = "Nota"})
        Assert.True(comNotas.Visible)
        Assert.False(comNotas.detail.Visible)
        Assert.Equal(0, comNotas.detail.Height.Value)
    End Sub

    <Fact>
    Public Sub Class_plan_mode_titles_the_page_and_swaps_the_footer()
        Dim r As New PAA_002Tabela(True, New Classes.Construtor With {.AnoLetivo = "2024/2025", .NomeDaTurma = "7B"})
        r.AtivarModoPlanoTurma("Plano de Turma 7B")

        Assert.Equal("Plano de Turma 7B", Find(Of TextBox)(r.pageHeaderSection1, "txtPAA").Value)
        Dim rodape = r.pageFooterSection1.Items.OfType(Of TextBox)().Select(Function(x) x.Value).ToList()
        ' The footer text is "Plano de Turma - " followed by the class name, " - " and the school
        ' year, for example "Plano de Turma - 7B - 2024/2025", and TextBox5 is removed from the
        ' footer.
        Assert.Contains("Plano de Turma - 7B - 2024/2025", rodape)
        Assert.DoesNotContain(r.TextBox5, r.pageFooterSection1.Items)
    End Sub

    <Fact>
    Public Sub Without_class_data_the_designer_footer_stays()
        ' With Nothing as class data, even though the flag is True, the footer keeps exactly its
        ' two designer items in order.
        Dim r As New PAA_002Tabela(True, Nothing)
        Assert.Equal({r.TextBox5, r.TextBox12}, r.pageFooterSection1.Items.ToArray())
    End Sub

    <Fact>
    Public Sub Run_time_table_places_columns_by_position()
        Dim r As New PAA_002Per()
        Dim f As New PAA_002Per.Formula With {.Tabela = New PAA_002Per.Table With {
            .DefColunas = New List(Of PAA_002Per.ConfColumns) From {
                New PAA_002Per.ConfColumns With {.Posicao = 1, .Titulo = "Atividades", .Tamanho = 4, .Name = "colA"},
                New PAA_002Per.ConfColumns With {.Posicao = 0, .Titulo = "Período", .Tamanho = 3, .Name = "colP"}},
            .Linhas = New List(Of PAA_002Per.Row) From {
                New PAA_002Per.Row With {.PosicaoLinha = 1, .Celulas = New List(Of PAA_002Per.Cell) From {
                    New PAA_002Per.Cell With {.PosicaoColuna = 1, .Conteudo = "3"}, New PAA_002Per.Cell With {.PosicaoColuna = 0, .Conteudo = "2.º"}}},
                New PAA_002Per.Row With {.PosicaoLinha = 0, .Celulas = New List(Of PAA_002Per.Cell) From {
                    New PAA_002Per.Cell With {.PosicaoColuna = 0, .Conteudo = "1.º"}, New PAA_002Per.Cell With {.PosicaoColuna = 1, .Conteudo = "6"}}}}}}
        ' Columns, rows and cells are listed out of order here; setToReport places them by
        ' Posicao, PosicaoLinha and PosicaoColuna, so list order has no effect.
        r.setToReport(f)

        Assert.Equal({"Período", "Atividades"}, r.Table1.ColumnGroups.Select(Function(g) DirectCast(g.ReportItem, TextBox).Value))
        Assert.Equal({3.0, 4.0}, r.Table1.Body.Columns.Select(Function(c) c.Width.Value))
        Dim celula = Function(l As Integer, c As Integer) DirectCast(r.Table1.Body(l, c).ReportItem, TextBox).Value
        ' Row 0 holds the cells of the row listed second, "1.º" then "6"; row 1 holds "2.º" then
        ' "3", even though that row's column-1 cell was listed first.
        Assert.Equal({"1.º", "6", "2.º", "3"}, {celula(0, 0), celula(0, 1), celula(1, 0), celula(1, 1)})
        Assert.Equal(2, r.Table1.Body.Rows.Count)
    End Sub

    <Fact>
    Public Sub Run_time_table_cells_each_span_one_row_and_one_column()
        Dim r As New PAA_002Per()
        r.setToReport(New PAA_002Per.Formula With {.Tabela = New PAA_002Per.Table With {
            .DefColunas = New List(Of PAA_002Per.ConfColumns) From {
                New PAA_002Per.ConfColumns With {.Posicao = 0, .Titulo = "Período", .Tamanho = 3, .Name = "colP"}},
            .Linhas = New List(Of PAA_002Per.Row) From {
                New PAA_002Per.Row With {.PosicaoLinha = 0, .Celulas = New List(Of PAA_002Per.Cell) From {
                    New PAA_002Per.Cell With {.PosicaoColuna = 0, .Conteudo = "1.º"}}}}}})

        Dim celula = r.Table1.Body(0, 0)
        ' Every generated cell spans exactly one row and one column, so no cells merge.
        Assert.Equal({1, 1}, {celula.RowSpan, celula.ColumnSpan})
    End Sub

    <Fact>
    Public Sub Run_time_table_without_rows_hides_the_report_unless_it_has_notes()
        Dim vazio As New PAA_002Per()
        vazio.setToReport(New PAA_002Per.Formula With {.Tabela = New PAA_002Per.Table})
        Assert.False(vazio.Visible)

        Dim comNotas As New PAA_002Per()
        comNotas.setToReport(New PAA_002Per.Formula With {.Observacoes = "Nota"})
        Assert.True(comNotas.Visible)
        Assert.False(comNotas.detail.Visible)
    End Sub

    <Fact>
    Public Sub Area_table_computes_each_deviation_and_the_pooled_total()
        Dim r As New PAA_003Tabela_EstruturaArea()
        Dim f As New PAA_003Tabela_EstruturaArea.Formula With {.TituloCol1 = "Departamento", .Tabela = New List(Of PAA_003Tabela_EstruturaArea.LinhaTabela) From {
            New PAA_003Tabela_EstruturaArea.LinhaTabela With {.EstruturaArea = "Línguas", .AulasPrevistas = 40, .AulasRealizadas = 30},
            New PAA_003Tabela_EstruturaArea.LinhaTabela With {.EstruturaArea = "Ciências", .AulasPrevistas = 10, .AulasRealizadas = 10}}}
        r.setToReport(f)

        ' Desvio is (realizadas − previstas) / previstas × 100 with two decimals and a percent
        ' sign: 30 of 40 gives −25.00% and 10 of 10 gives 0.00%. The expected text uses ToString,
        ' so the decimal separator follows the current culture.
        Assert.Equal({(-25.0).ToString("0.00") & "%", (0.0).ToString("0.00") & "%"}, f.Tabela.Select(Function(x) x.Desvio))
        ' TotalField repeats the pooled deviation on every row: (40 − 50) / 50 = −20.00% from the
        ' summed lessons, not the −12.50% an average of the row deviations would give.
        Assert.All(f.Tabela, Sub(x) Assert.Equal((-20.0).ToString("0.00") & "%", x.TotalField))
        Assert.Equal("Departamento", r.col1.Value)
        Assert.Same(f.Tabela, r.Table1.DataSource)
        ' TextBox2 evaluates to 50 over the table, which is the sum of AulasPrevistas (40 + 10).
        Assert.Equal(50D, ExpressionEvaluator.Evaluate(r.TextBox2.Value, f.Tabela))
    End Sub

    <Fact>
    Public Sub Area_table_leaves_the_deviation_blank_without_planned_lessons_and_takes_no_table()
        Dim r As New PAA_003Tabela_EstruturaArea()
        Dim f As New PAA_003Tabela_EstruturaArea.Formula With {.Tabela = New List(Of PAA_003Tabela_EstruturaArea.LinhaTabela) From {
            New PAA_003Tabela_EstruturaArea.LinhaTabela With {.EstruturaArea = "Artes", .AulasPrevistas = 0, .AulasRealizadas = 3}}}
        r.setToReport(f)
        ' With 0 planned lessons, Desvio and TotalField both stay empty strings instead of a
        ' division by zero.
        Assert.Equal("", f.Tabela.Single().Desvio)
        Assert.Equal("", f.Tabela.Single().TotalField)

        Dim semTabela As New PAA_003Tabela_EstruturaArea()
        semTabela.setToReport(New PAA_003Tabela_EstruturaArea.Formula With {.TituloCol1 = "Grupo"})
        Assert.Equal("Grupo", semTabela.col1.Value)
    End Sub

    <Theory>
    <InlineData(Nothing, True)>
    <InlineData(" ", False)>
    Public Sub Area_table_notes_box_hides_only_for_missing_notes(notas As String, escondida As Boolean)
        Dim r As New PAA_003Tabela_EstruturaArea()
        Dim f As New PAA_003Tabela_EstruturaArea.Formula With {.Observacoes = notas}
        ' Only the Nothing case hides TextBox36; a one-space note counts as present and keeps the
        ' box shown.
        Assert.Equal(escondida, HiddenByRule(r.TextBox36, f, GetType(PAA_003Tabela_EstruturaArea)))
    End Sub
End Class
