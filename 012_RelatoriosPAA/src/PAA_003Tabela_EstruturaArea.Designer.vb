Partial Class PAA_003Tabela_EstruturaArea
    Inherits Telerik.Reporting.Report

    Private Sub InitializeComponent()
        Dim FormattingRule1 As Telerik.Reporting.Drawing.FormattingRule
        Dim StyleRule1 As Telerik.Reporting.Drawing.StyleRule
        Dim TableGroup1 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup2 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup3 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup4 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup5 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup6 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup7 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup8 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup9 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        FormattingRule1 = New Telerik.Reporting.Drawing.FormattingRule()
        StyleRule1 = New Telerik.Reporting.Drawing.StyleRule()
        Me.col1 = New Telerik.Reporting.TextBox()
        Me.col2 = New Telerik.Reporting.TextBox()
        Me.col3 = New Telerik.Reporting.TextBox()
        Me.col4 = New Telerik.Reporting.TextBox()
        Me.col5 = New Telerik.Reporting.TextBox()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.TextBox13 = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.Table1 = New Telerik.Reporting.Table()
        Me.TextBox7 = New Telerik.Reporting.TextBox()
        Me.TextBox8 = New Telerik.Reporting.TextBox()
        Me.TextBox9 = New Telerik.Reporting.TextBox()
        Me.TextBox4 = New Telerik.Reporting.TextBox()
        Me.TextBox15 = New Telerik.Reporting.TextBox()
        Me.TextBox1 = New Telerik.Reporting.TextBox()
        Me.TextBox2 = New Telerik.Reporting.TextBox()
        Me.TextBox3 = New Telerik.Reporting.TextBox()
        Me.TextBox6 = New Telerik.Reporting.TextBox()
        Me.TextBox10 = New Telerik.Reporting.TextBox()
        Me.pageFooterSection1 = New Telerik.Reporting.PageFooterSection()
        Me.TextBox5 = New Telerik.Reporting.TextBox()
        Me.TextBox12 = New Telerik.Reporting.TextBox()
        Me.ReportFooterSection1 = New Telerik.Reporting.ReportFooterSection()
        Me.TextBox36 = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'col1
        '
        Me.col1.Name = "col1"
        Me.col1.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(10.079950332641602), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441))
        Me.col1.Style.BackgroundColor = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col1.Style.BorderColor.Default = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col1.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col1.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col1.Style.Color = System.Drawing.Color.White
        Me.col1.Style.Font.Bold = True
        Me.col1.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col1.Value = ""
        '
        'col2
        '
        Me.col2.Name = "col2"
        Me.col2.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.2366578578948975), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441))
        Me.col2.Style.BackgroundColor = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col2.Style.BorderColor.Default = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col2.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col2.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col2.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col2.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col2.Style.Color = System.Drawing.Color.White
        Me.col2.Style.Font.Bold = True
        Me.col2.Style.LineColor = System.Drawing.Color.Empty
        Me.col2.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col2.Value = "Previstas"
        '
        'col3
        '
        Me.col3.Name = "col3"
        Me.col3.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.2366578578948975), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441))
        Me.col3.Style.BackgroundColor = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col3.Style.BorderColor.Default = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col3.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col3.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col3.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col3.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col3.Style.Color = System.Drawing.Color.White
        Me.col3.Style.Font.Bold = True
        Me.col3.Style.LineColor = System.Drawing.Color.Empty
        Me.col3.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col3.StyleName = ""
        Me.col3.Value = "Realizadas"
        '
        'col4
        '
        Me.col4.Name = "col4"
        Me.col4.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.2365710735321045), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441))
        Me.col4.Style.BackgroundColor = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col4.Style.BorderColor.Default = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col4.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col4.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col4.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col4.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col4.Style.Color = System.Drawing.Color.White
        Me.col4.Style.Font.Bold = True
        Me.col4.Style.LineColor = System.Drawing.Color.Empty
        Me.col4.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col4.Value = "Não realizadas"
        '
        'col5
        '
        Me.col5.Name = "col5"
        Me.col5.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.2101621627807617), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441))
        Me.col5.Style.BackgroundColor = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col5.Style.BorderColor.Default = System.Drawing.Color.FromArgb(75, 152, 127)
        Me.col5.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col5.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col5.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.col5.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.col5.Style.Color = System.Drawing.Color.White
        Me.col5.Style.Font.Bold = True
        Me.col5.Style.LineColor = System.Drawing.Color.Empty
        Me.col5.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col5.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col5.StyleName = ""
        Me.col5.Value = "Desvio"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Height = Telerik.Reporting.Drawing.Unit.Cm(1.7999999523162842)
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox13})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.00010015169391408563), Telerik.Reporting.Drawing.Unit.Cm(0.4000000059604645))
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(18.973539352416992), Telerik.Reporting.Drawing.Unit.Cm(0.9999998807907104))
        Me.TextBox13.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(16)
        Me.TextBox13.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox13.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox13.Value = "=Fields.Descricao"
        '
        'detail
        '
        Me.detail.Height = Telerik.Reporting.Drawing.Unit.Cm(2.8000004291534424)
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.Table1})
        Me.detail.Name = "detail"
        '
        'Table1
        '
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Cm(10.079950332641602)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Cm(2.2366578578948975)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Cm(2.2366578578948975)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Cm(2.2365710735321045)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Cm(2.2101621627807617)))
        Me.Table1.Body.Rows.Add(New Telerik.Reporting.TableBodyRow(Telerik.Reporting.Drawing.Unit.Cm(0.5999999046325684)))
        Me.Table1.Body.Rows.Add(New Telerik.Reporting.TableBodyRow(Telerik.Reporting.Drawing.Unit.Cm(0.8200000524520874)))
        Me.Table1.Body.SetCellContent(0, 0, Me.TextBox7)
        Me.Table1.Body.SetCellContent(0, 1, Me.TextBox8)
        Me.Table1.Body.SetCellContent(0, 3, Me.TextBox9)
        Me.Table1.Body.SetCellContent(0, 2, Me.TextBox4)
        Me.Table1.Body.SetCellContent(0, 4, Me.TextBox15)
        Me.Table1.Body.SetCellContent(1, 0, Me.TextBox1)
        Me.Table1.Body.SetCellContent(1, 1, Me.TextBox2)
        Me.Table1.Body.SetCellContent(1, 2, Me.TextBox3)
        Me.Table1.Body.SetCellContent(1, 3, Me.TextBox6)
        Me.Table1.Body.SetCellContent(1, 4, Me.TextBox10)
        TableGroup1.Name = "tableGroup"
        TableGroup1.ReportItem = Me.col1
        TableGroup2.Name = "tableGroup1"
        TableGroup2.ReportItem = Me.col2
        TableGroup3.Name = "group"
        TableGroup3.ReportItem = Me.col3
        TableGroup4.Name = "tableGroup2"
        TableGroup4.ReportItem = Me.col4
        TableGroup5.Name = "group3"
        TableGroup5.ReportItem = Me.col5
        Me.Table1.ColumnGroups.Add(TableGroup1)
        Me.Table1.ColumnGroups.Add(TableGroup2)
        Me.Table1.ColumnGroups.Add(TableGroup3)
        Me.Table1.ColumnGroups.Add(TableGroup4)
        Me.Table1.ColumnGroups.Add(TableGroup5)
        Me.Table1.ColumnHeadersPrintOnEveryPage = True
        Me.Table1.Docking = Telerik.Reporting.DockingStyle.Top
        Me.Table1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox7, Me.TextBox8, Me.TextBox9, Me.TextBox4, Me.TextBox15, Me.TextBox1, Me.TextBox2, Me.TextBox3, Me.TextBox6, Me.TextBox10, Me.col1, Me.col2, Me.col3, Me.col4, Me.col5})
        Me.Table1.KeepTogether = True
        Me.Table1.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.00010012308484874666), Telerik.Reporting.Drawing.Unit.Cm(0.00010012308484874666))
        Me.Table1.Name = "Table1"
        TableGroup7.Name = "group1"
        TableGroup6.ChildGroups.Add(TableGroup7)
        TableGroup6.Groupings.Add(New Telerik.Reporting.Grouping(Nothing))
        TableGroup6.Name = "detailTableGroup"
        TableGroup9.Name = "group2"
        TableGroup8.ChildGroups.Add(TableGroup9)
        TableGroup8.Groupings.Add(New Telerik.Reporting.Grouping(""""""))
        TableGroup8.Name = "rowGroup"
        TableGroup8.Sortings.Add(New Telerik.Reporting.Sorting("""""", Telerik.Reporting.SortDirection.Asc))
        Me.Table1.RowGroups.Add(TableGroup6)
        Me.Table1.RowGroups.Add(TableGroup8)
        Me.Table1.RowHeadersPrintOnEveryPage = False
        Me.Table1.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(19), Telerik.Reporting.Drawing.Unit.Cm(2.6000030040740967))
        '
        'TextBox7
        '
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(100.79950714111328), Telerik.Reporting.Drawing.Unit.Cm(0.5999999046325684))
        Me.TextBox7.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox7.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox7.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8)
        Me.TextBox7.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox7.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox7.StyleName = ""
        Me.TextBox7.Value = "=Fields.EstruturaArea"
        '
        'TextBox8
        '
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(22.366579055786133), Telerik.Reporting.Drawing.Unit.Cm(0.5999999046325684))
        Me.TextBox8.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox8.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox8.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8)
        Me.TextBox8.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox8.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox8.StyleName = ""
        Me.TextBox8.Value = "=Fields.AulasPrevistas"
        '
        'TextBox9
        '
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(22.36570930480957), Telerik.Reporting.Drawing.Unit.Cm(0.5999999046325684))
        Me.TextBox9.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox9.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox9.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8)
        Me.TextBox9.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox9.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox9.StyleName = ""
        Me.TextBox9.Value = "=Fields.AulasNaoRealizadas"
        '
        'TextBox4
        '
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.2366578578948975), Telerik.Reporting.Drawing.Unit.Cm(0.5999999046325684))
        Me.TextBox4.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox4.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox4.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8)
        Me.TextBox4.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox4.StyleName = ""
        Me.TextBox4.Value = "=Fields.AulasRealizadas"
        '
        'TextBox15
        '
        Me.TextBox15.Format = ""
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.2101621627807617), Telerik.Reporting.Drawing.Unit.Cm(0.5999999046325684))
        Me.TextBox15.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox15.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox15.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8)
        Me.TextBox15.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox15.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox15.StyleName = ""
        Me.TextBox15.Value = "=Fields.Desvio"
        '
        'TextBox1
        '
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(100.79950714111328), Telerik.Reporting.Drawing.Unit.Cm(0.8200000524520874))
        Me.TextBox1.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox1.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox1.Style.Font.Bold = True
        Me.TextBox1.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(10)
        Me.TextBox1.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox1.StyleName = ""
        Me.TextBox1.Value = "Total"
        '
        'TextBox2
        '
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(22.366579055786133), Telerik.Reporting.Drawing.Unit.Cm(0.8200000524520874))
        Me.TextBox2.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox2.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox2.Style.Font.Bold = True
        Me.TextBox2.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(10)
        Me.TextBox2.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox2.StyleName = ""
        Me.TextBox2.Value = "= SUM(Fields.AulasPrevistas)"
        '
        'TextBox3
        '
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(22.366579055786133), Telerik.Reporting.Drawing.Unit.Cm(0.8200000524520874))
        Me.TextBox3.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox3.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox3.Style.Font.Bold = True
        Me.TextBox3.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(10)
        Me.TextBox3.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox3.StyleName = ""
        Me.TextBox3.Value = "= SUM(Fields.AulasRealizadas)"
        '
        'TextBox6
        '
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(22.36570930480957), Telerik.Reporting.Drawing.Unit.Cm(0.8200000524520874))
        Me.TextBox6.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox6.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox6.Style.Font.Bold = True
        Me.TextBox6.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(10)
        Me.TextBox6.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox6.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox6.StyleName = ""
        Me.TextBox6.Value = "= SUM(Fields.AulasNaoRealizadas)"
        '
        'TextBox10
        '
        Me.TextBox10.Format = ""
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(22.101621627807617), Telerik.Reporting.Drawing.Unit.Cm(0.8200000524520874))
        Me.TextBox10.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox10.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox10.Style.Font.Bold = True
        Me.TextBox10.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(10)
        Me.TextBox10.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox10.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox10.StyleName = ""
        Me.TextBox10.Value = "= Fields.TotalField"
        '
        'pageFooterSection1
        '
        Me.pageFooterSection1.Height = Telerik.Reporting.Drawing.Unit.Cm(1)
        Me.pageFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox5, Me.TextBox12})
        Me.pageFooterSection1.Name = "pageFooterSection1"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.599999725818634), Telerik.Reporting.Drawing.Unit.Cm(0))
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(14.699999809265137), Telerik.Reporting.Drawing.Unit.Cm(0.4999048709869385))
        Me.TextBox5.Style.Color = System.Drawing.Color.Gainsboro
        Me.TextBox5.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(7)
        Me.TextBox5.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox5.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox5.Value = "Empresa Exemplo - Soluções Informáticas"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(15.300199508666992), Telerik.Reporting.Drawing.Unit.Cm(0))
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(3.0000009536743164), Telerik.Reporting.Drawing.Unit.Cm(0.4999048709869385))
        Me.TextBox12.Style.Color = System.Drawing.Color.FromArgb(143, 143, 143)
        Me.TextBox12.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(7)
        Me.TextBox12.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox12.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox12.Value = "Página {PageNumber} de {PageCount}"
        '
        'ReportFooterSection1
        '
        Me.ReportFooterSection1.Height = Telerik.Reporting.Drawing.Unit.Cm(2.299999475479126)
        Me.ReportFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox36})
        Me.ReportFooterSection1.Name = "ReportFooterSection1"
        '
        'TextBox36
        '
        FormattingRule1.Filters.Add(New Telerik.Reporting.Filter("= EscondeObservacoes(fields.Observacoes)", Telerik.Reporting.FilterOperator.Equal, "true"))
        FormattingRule1.Style.Visible = False
        Me.TextBox36.ConditionalFormatting.AddRange(New Telerik.Reporting.Drawing.FormattingRule() {FormattingRule1})
        Me.TextBox36.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.00010012308484874666), Telerik.Reporting.Drawing.Unit.Cm(0.49999934434890747))
        Me.TextBox36.Name = "TextBox36"
        Me.TextBox36.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(18.973539352416992), Telerik.Reporting.Drawing.Unit.Cm(1.312082052230835))
        Me.TextBox36.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox36.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox36.Style.Color = System.Drawing.Color.Black
        Me.TextBox36.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(9)
        Me.TextBox36.Style.Padding.Top = Telerik.Reporting.Drawing.Unit.Point(2)
        Me.TextBox36.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Top
        Me.TextBox36.Value = "= Fields.Observacoes"
        '
        'PAA_003Tabela_EstruturaArea
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail, Me.pageFooterSection1, Me.ReportFooterSection1})
        Me.Name = "PAA_002Per"
        Me.PageSettings.Landscape = False
        Me.PageSettings.Margins = New Telerik.Reporting.Drawing.MarginsU(Telerik.Reporting.Drawing.Unit.Mm(10), Telerik.Reporting.Drawing.Unit.Mm(10), Telerik.Reporting.Drawing.Unit.Mm(0), Telerik.Reporting.Drawing.Unit.Mm(0))
        Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        StyleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.TypeSelector(GetType(Telerik.Reporting.TextItemBase)), New Telerik.Reporting.Drawing.TypeSelector(GetType(Telerik.Reporting.HtmlTextBox))})
        StyleRule1.Style.Padding.Left = Telerik.Reporting.Drawing.Unit.Point(2)
        StyleRule1.Style.Padding.Right = Telerik.Reporting.Drawing.Unit.Point(2)
        Me.StyleSheet.AddRange(New Telerik.Reporting.Drawing.StyleRule() {StyleRule1})
        Me.Width = Telerik.Reporting.Drawing.Unit.Cm(19)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents pageFooterSection1 As Telerik.Reporting.PageFooterSection
    Friend WithEvents col1 As Telerik.Reporting.TextBox
    Friend WithEvents col2 As Telerik.Reporting.TextBox
    Friend WithEvents col4 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox7 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox8 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox9 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox13 As Telerik.Reporting.TextBox
    Friend WithEvents Table1 As Telerik.Reporting.Table
    Friend WithEvents TextBox4 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox15 As Telerik.Reporting.TextBox
    Friend WithEvents col3 As Telerik.Reporting.TextBox
    Friend WithEvents col5 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox5 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox12 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox1 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox2 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox3 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox6 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox10 As Telerik.Reporting.TextBox
    Friend WithEvents ReportFooterSection1 As Telerik.Reporting.ReportFooterSection
    Friend WithEvents TextBox36 As Telerik.Reporting.TextBox
End Class
