Imports System.ComponentModel
Imports System.Drawing
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Partial Class PAA_002Tabela
    Inherits Telerik.Reporting.Report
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
    Friend WithEvents TextBox18 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox21 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox24 As Telerik.Reporting.TextBox
    Friend WithEvents col3 As Telerik.Reporting.TextBox
    Friend WithEvents col5 As Telerik.Reporting.TextBox
    Friend WithEvents col6 As Telerik.Reporting.TextBox
    Friend WithEvents col7 As Telerik.Reporting.TextBox
    Friend WithEvents col8 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox5 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox12 As Telerik.Reporting.TextBox
    Friend WithEvents ReportFooterSection1 As Telerik.Reporting.ReportFooterSection
    Friend WithEvents TextBox36 As Telerik.Reporting.TextBox
    Friend WithEvents pageHeaderSection1 As Telerik.Reporting.PageHeaderSection
    Private Sub InitializeComponent()
        Dim TableGroup As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup1 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim group As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim TableGroup2 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim group3 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim group4 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim group5 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim group6 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim detailTableGroup As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim group1 As Telerik.Reporting.TableGroup = New Telerik.Reporting.TableGroup()
        Dim FormattingRule1 As Telerik.Reporting.Drawing.FormattingRule = New Telerik.Reporting.Drawing.FormattingRule()
        Dim FormattingRule2 As Telerik.Reporting.Drawing.FormattingRule = New Telerik.Reporting.Drawing.FormattingRule()
        Dim FormattingRule3 As Telerik.Reporting.Drawing.FormattingRule = New Telerik.Reporting.Drawing.FormattingRule()
        Dim StyleRule1 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Me.col1 = New Telerik.Reporting.TextBox()
        Me.col2 = New Telerik.Reporting.TextBox()
        Me.col3 = New Telerik.Reporting.TextBox()
        Me.col4 = New Telerik.Reporting.TextBox()
        Me.col5 = New Telerik.Reporting.TextBox()
        Me.col6 = New Telerik.Reporting.TextBox()
        Me.col7 = New Telerik.Reporting.TextBox()
        Me.col8 = New Telerik.Reporting.TextBox()
        Me.pageHeaderSection1 = New Telerik.Reporting.PageHeaderSection()
        Me.TextBox13 = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.Table1 = New Telerik.Reporting.Table()
        Me.TextBox7 = New Telerik.Reporting.TextBox()
        Me.TextBox8 = New Telerik.Reporting.TextBox()
        Me.TextBox9 = New Telerik.Reporting.TextBox()
        Me.TextBox4 = New Telerik.Reporting.TextBox()
        Me.TextBox15 = New Telerik.Reporting.TextBox()
        Me.TextBox18 = New Telerik.Reporting.TextBox()
        Me.TextBox21 = New Telerik.Reporting.TextBox()
        Me.TextBox24 = New Telerik.Reporting.TextBox()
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
        Me.col1.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(0.926344633102417R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col1.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col1.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col1.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col1.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.col1.Style.Color = System.Drawing.Color.White
        Me.col1.Style.Font.Bold = True
        Me.col1.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col1.Value = "Mês"
        '
        'col2
        '
        Me.col2.Name = "col2"
        Me.col2.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(1.1911879777908325R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col2.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col2.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col2.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col2.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col2.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.None
        Me.col2.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.col2.Style.Color = System.Drawing.Color.White
        Me.col2.Style.Font.Bold = True
        Me.col2.Style.LineColor = System.Drawing.Color.Empty
        Me.col2.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col2.Value = "Data"
        '
        'col3
        '
        Me.col3.Name = "col3"
        Me.col3.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(3.458652973175049R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col3.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col3.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col3.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col3.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col3.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.None
        Me.col3.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.col3.Style.Color = System.Drawing.Color.White
        Me.col3.Style.Font.Bold = True
        Me.col3.Style.LineColor = System.Drawing.Color.Empty
        Me.col3.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col3.StyleName = ""
        Me.col3.Value = "Atividade"
        '
        'col4
        '
        Me.col4.Name = "col4"
        Me.col4.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(9.374970436096191R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col4.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col4.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col4.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col4.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col4.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.None
        Me.col4.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.col4.Style.Color = System.Drawing.Color.White
        Me.col4.Style.Font.Bold = True
        Me.col4.Style.LineColor = System.Drawing.Color.Empty
        Me.col4.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col4.Value = "Descrição resumida"
        '
        'col5
        '
        Me.col5.Name = "col5"
        Me.col5.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(4.59749698638916R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col5.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col5.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col5.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col5.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col5.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.None
        Me.col5.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.col5.Style.Color = System.Drawing.Color.White
        Me.col5.Style.Font.Bold = True
        Me.col5.Style.LineColor = System.Drawing.Color.Empty
        Me.col5.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col5.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col5.StyleName = ""
        Me.col5.Value = "Dinamizador"
        '
        'col6
        '
        Me.col6.Name = "col6"
        Me.col6.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(3.8294432163238525R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col6.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col6.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col6.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col6.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col6.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.None
        Me.col6.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.col6.Style.Color = System.Drawing.Color.White
        Me.col6.Style.Font.Bold = True
        Me.col6.Style.LineColor = System.Drawing.Color.Empty
        Me.col6.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col6.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col6.StyleName = ""
        Me.col6.Value = "Público-alvo"
        '
        'col7
        '
        Me.col7.Name = "col7"
        Me.col7.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(1.6047245264053345R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col7.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col7.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col7.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col7.Style.BorderColor.Right = System.Drawing.Color.White
        Me.col7.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.None
        Me.col7.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.col7.Style.Color = System.Drawing.Color.White
        Me.col7.Style.Font.Bold = True
        Me.col7.Style.LineColor = System.Drawing.Color.Empty
        Me.col7.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col7.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col7.StyleName = ""
        Me.col7.Value = "Custo (Escola)"
        '
        'col8
        '
        Me.col8.Name = "col8"
        Me.col8.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.7170803546905518R), Telerik.Reporting.Drawing.Unit.Cm(1.180003046989441R))
        Me.col8.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col8.Style.BorderColor.Default = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.col8.Style.BorderColor.Left = System.Drawing.Color.White
        Me.col8.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.None
        Me.col8.Style.Color = System.Drawing.Color.White
        Me.col8.Style.Font.Bold = True
        Me.col8.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.col8.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.col8.StyleName = ""
        Me.col8.Value = "Objetivos PE"
        '
        'pageHeaderSection1
        '
        Me.pageHeaderSection1.Height = Telerik.Reporting.Drawing.Unit.Cm(1.7999999523162842R)
        Me.pageHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox13})
        Me.pageHeaderSection1.Name = "pageHeaderSection1"
        Me.pageHeaderSection1.PrintOnFirstPage = True
        '
        'TextBox13
        '
        Me.TextBox13.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.00010015169391408563R), Telerik.Reporting.Drawing.Unit.Cm(0.4000000059604645R))
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(27.69969940185547R), Telerik.Reporting.Drawing.Unit.Cm(0.9999998807907104R))
        Me.TextBox13.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(16.0R)
        Me.TextBox13.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox13.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox13.Value = "= Fields.Descricao"
        '
        'detail
        '
        Me.detail.Height = Telerik.Reporting.Drawing.Unit.Cm(1.7999998331069946R)
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.Table1})
        Me.detail.Name = "detail"
        '
        'Table1
        '
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(9.26345443725586R)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(11.911873817443848R)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(34.58654022216797R)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(93.74966430664062R)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(45.9749641418457R)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(38.2944221496582R)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(16.04724884033203R)))
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Telerik.Reporting.Drawing.Unit.Mm(27.170818328857422R)))
        Me.Table1.Body.Rows.Add(New Telerik.Reporting.TableBodyRow(Telerik.Reporting.Drawing.Unit.Cm(0.5999999642372131R)))
        Me.Table1.Body.SetCellContent(0, 0, Me.TextBox7)
        Me.Table1.Body.SetCellContent(0, 1, Me.TextBox8)
        Me.Table1.Body.SetCellContent(0, 3, Me.TextBox9)
        Me.Table1.Body.SetCellContent(0, 2, Me.TextBox4)
        Me.Table1.Body.SetCellContent(0, 4, Me.TextBox15)
        Me.Table1.Body.SetCellContent(0, 5, Me.TextBox18)
        Me.Table1.Body.SetCellContent(0, 6, Me.TextBox21)
        Me.Table1.Body.SetCellContent(0, 7, Me.TextBox24)
        TableGroup.Name = "tableGroup"
        TableGroup.ReportItem = Me.col1
        TableGroup1.Name = "tableGroup1"
        TableGroup1.ReportItem = Me.col2
        group.Name = "group"
        group.ReportItem = Me.col3
        TableGroup2.Name = "tableGroup2"
        TableGroup2.ReportItem = Me.col4
        group3.Name = "group3"
        group3.ReportItem = Me.col5
        group4.Name = "group4"
        group4.ReportItem = Me.col6
        group5.Name = "group5"
        group5.ReportItem = Me.col7
        group6.Name = "group6"
        group6.ReportItem = Me.col8
        Me.Table1.ColumnGroups.Add(TableGroup)
        Me.Table1.ColumnGroups.Add(TableGroup1)
        Me.Table1.ColumnGroups.Add(group)
        Me.Table1.ColumnGroups.Add(TableGroup2)
        Me.Table1.ColumnGroups.Add(group3)
        Me.Table1.ColumnGroups.Add(group4)
        Me.Table1.ColumnGroups.Add(group5)
        Me.Table1.ColumnGroups.Add(group6)
        Me.Table1.ColumnHeadersPrintOnEveryPage = True
        Me.Table1.Docking = Telerik.Reporting.DockingStyle.Fill
        Me.Table1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox7, Me.TextBox8, Me.TextBox9, Me.TextBox4, Me.TextBox15, Me.TextBox18, Me.TextBox21, Me.TextBox24, Me.col1, Me.col2, Me.col3, Me.col4, Me.col5, Me.col6, Me.col7, Me.col8})
        Me.Table1.KeepTogether = True
        Me.Table1.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.00010012308484874666R), Telerik.Reporting.Drawing.Unit.Cm(0.00010012308484874666R))
        Me.Table1.Name = "Table1"
        group1.Name = "group1"
        detailTableGroup.ChildGroups.Add(group1)
        detailTableGroup.Groupings.Add(New Telerik.Reporting.Grouping(Nothing))
        detailTableGroup.Name = "detailTableGroup"
        Me.Table1.RowGroups.Add(detailTableGroup)
        Me.Table1.RowHeadersPrintOnEveryPage = False
        Me.Table1.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(276.9990234375R), Telerik.Reporting.Drawing.Unit.Cm(1.7800030708312988R))
        '
        'TextBox7
        '
        FormattingRule1.Filters.Add(New Telerik.Reporting.Filter("=Fields.AtividadeCancelada", Telerik.Reporting.FilterOperator.Equal, "true"))
        FormattingRule1.Style.Color = System.Drawing.Color.Silver
        Me.TextBox7.ConditionalFormatting.AddRange(New Telerik.Reporting.Drawing.FormattingRule() {FormattingRule1})
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(9.263449668884277R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox7.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox7.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox7.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox7.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox7.StyleName = ""
        Me.TextBox7.Value = "=Fields.mes"
        '
        'TextBox8
        '
        FormattingRule2.Filters.Add(New Telerik.Reporting.Filter("=Fields.AtividadeCancelada", Telerik.Reporting.FilterOperator.Equal, "true"))
        FormattingRule2.Style.Color = System.Drawing.Color.Silver
        Me.TextBox8.ConditionalFormatting.AddRange(New Telerik.Reporting.Drawing.FormattingRule() {FormattingRule2})
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(11.911879539489746R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox8.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox8.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox8.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox8.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox8.StyleName = ""
        Me.TextBox8.Value = "=Fields.Data"
        '
        'TextBox9
        '
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(93.74970245361328R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox9.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox9.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox9.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox9.StyleName = ""
        Me.TextBox9.Value = "=Fields.DescricaoResumida"
        '
        'TextBox4
        '
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(3.458653688430786R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox4.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox4.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox4.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox4.StyleName = ""
        Me.TextBox4.Value = "=Fields.Atividade"
        '
        'TextBox15
        '
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(4.597496509552002R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox15.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox15.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox15.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox15.StyleName = ""
        Me.TextBox15.Value = "=Fields.Dinamizador"
        '
        'TextBox18
        '
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(3.8294432163238525R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox18.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox18.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox18.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox18.StyleName = ""
        Me.TextBox18.Value = "=Fields.PublicoAlvo"
        '
        'TextBox21
        '
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(1.6047248840332031R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox21.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox21.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox21.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox21.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox21.StyleName = ""
        Me.TextBox21.Value = "=Fields.CustoEscola"
        '
        'TextBox24
        '
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(2.7170817852020264R), Telerik.Reporting.Drawing.Unit.Cm(0.6000000238418579R))
        Me.TextBox24.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox24.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox24.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(8.0R)
        Me.TextBox24.StyleName = ""
        Me.TextBox24.Value = "=Fields.ObjetivosPE"
        '
        'pageFooterSection1
        '
        Me.pageFooterSection1.Height = Telerik.Reporting.Drawing.Unit.Cm(1.0R)
        Me.pageFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox5, Me.TextBox12})
        Me.pageFooterSection1.Name = "pageFooterSection1"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.599999725818634R), Telerik.Reporting.Drawing.Unit.Cm(0R))
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(23.699800491333008R), Telerik.Reporting.Drawing.Unit.Cm(0.4999048709869385R))
        Me.TextBox5.Style.Color = System.Drawing.Color.Gainsboro
        Me.TextBox5.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(7.0R)
        Me.TextBox5.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox5.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox5.Value = "Empresa Exemplo - Sistemas de Informação, Lda."
        '
        'TextBox12
        '
        Me.TextBox12.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(24.30000114440918R), Telerik.Reporting.Drawing.Unit.Cm(0R))
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(3.0000009536743164R), Telerik.Reporting.Drawing.Unit.Cm(0.4999048709869385R))
        Me.TextBox12.Style.Color = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.TextBox12.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(7.0R)
        Me.TextBox12.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox12.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox12.Value = "Página {PageNumber} de {PageCount}"
        '
        'ReportFooterSection1
        '
        FormattingRule3.Filters.Add(New Telerik.Reporting.Filter("= Fields.EscondeObservacoes", Telerik.Reporting.FilterOperator.Equal, "true"))
        FormattingRule3.Style.Visible = False
        Me.ReportFooterSection1.ConditionalFormatting.AddRange(New Telerik.Reporting.Drawing.FormattingRule() {FormattingRule3})
        Me.ReportFooterSection1.Height = Telerik.Reporting.Drawing.Unit.Cm(2.200000524520874R)
        Me.ReportFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox36})
        Me.ReportFooterSection1.Name = "ReportFooterSection1"
        '
        'TextBox36
        '
        Me.TextBox36.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0R), Telerik.Reporting.Drawing.Unit.Cm(0.5000002384185791R))
        Me.TextBox36.Name = "TextBox36"
        Me.TextBox36.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Cm(27.699800491333008R), Telerik.Reporting.Drawing.Unit.Cm(1.312082052230835R))
        Me.TextBox36.Style.BorderColor.Default = System.Drawing.Color.Silver
        Me.TextBox36.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox36.Style.Color = System.Drawing.Color.Black
        Me.TextBox36.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(9.0R)
        Me.TextBox36.Style.Padding.Top = Telerik.Reporting.Drawing.Unit.Point(2.0R)
        Me.TextBox36.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Top
        Me.TextBox36.Value = "= Fields.Observacoes"
        '
        'PAA_002Tabela
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageHeaderSection1, Me.detail, Me.pageFooterSection1, Me.ReportFooterSection1})
        Me.Name = "PAA_002Per"
        Me.PageSettings.Landscape = True
        Me.PageSettings.Margins = New Telerik.Reporting.Drawing.MarginsU(Telerik.Reporting.Drawing.Unit.Mm(10.0R), Telerik.Reporting.Drawing.Unit.Mm(10.0R), Telerik.Reporting.Drawing.Unit.Mm(1.0R), Telerik.Reporting.Drawing.Unit.Mm(1.0R))
        Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        StyleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.TypeSelector(GetType(Telerik.Reporting.TextItemBase)), New Telerik.Reporting.Drawing.TypeSelector(GetType(Telerik.Reporting.HtmlTextBox))})
        StyleRule1.Style.Padding.Left = Telerik.Reporting.Drawing.Unit.Point(2.0R)
        StyleRule1.Style.Padding.Right = Telerik.Reporting.Drawing.Unit.Point(2.0R)
        Me.StyleSheet.AddRange(New Telerik.Reporting.Drawing.StyleRule() {StyleRule1})
        Me.Width = Telerik.Reporting.Drawing.Unit.Mm(276.9990234375R)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
