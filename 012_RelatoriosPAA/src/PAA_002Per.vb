' Builds a Telerik report whose table columns and rows are created at run time from a Formula
' object. setToReport is the entry point. It binds the Formula as the data source and decides
' visibility when there are no rows. Otherwise it clears the table and rebuilds it: first one
' header per column definition in Posicao order, then one body row per Row. Column widths come
' from ConfColumns.Tamanho, and each cell takes its width from the definition whose Posicao
' matches its PosicaoColuna. The nested classes at the bottom form the input model.
Imports System.ComponentModel
Imports System.Drawing
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports System.Drawing.Printing
Partial Public Class PAA_002Per
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' Utils.setFooterPlanoTurma is called only when the flag is set and data is supplied;
    ''' otherwise the footer stays as InitializeComponent leaves it.
    ''' </summary>
    Public Sub New(Optional isPlanoTurma As Boolean = False, Optional dados As Classes.Construtor = Nothing)
        InitializeComponent()
        If isPlanoTurma AndAlso dados IsNot Nothing Then
            Utils.setFooterPlanoTurma(pageFooterSection1, dados)
        End If
    End Sub


    Public Sub setToReport(formula As Formula)
        'Assigna os dados para o relatorio (dataSource = formula)
        If formula Is Nothing Then
            ' A null formula leaves the report untouched, with no data source set and the table as
            ' initialized.
            Return
        End If
        Me.DataSource = formula

        ' With no rows and no observations, the whole report is hidden. If observations exist,
        ' only the detail section is hidden and shrunk to height 0, so the other sections lay out
        ' without a gap. In both cases the table is not rebuilt.
        If formula.Tabela Is Nothing OrElse formula.Tabela.Linhas Is Nothing OrElse Not formula.Tabela.Linhas.Any Then
            If formula.EscondeObservacoes Then
                Me.Visible = False
            Else
                Me.detail.Visible = False
                Me.detail.Height = New Unit(0)
            End If

            Return
        End If
        ' Clearing first keeps repeated calls from stacking new columns and rows onto earlier
        ' ones.
        Me.LimparTabela()
        ' Headers are added in ascending Posicao, so the table's column index follows Posicao
        ' rather than list order.
        For Each conf As ConfColumns In formula.Tabela.DefColunas.OrderBy(Function(x) x.Posicao)
            addColumn(conf)
        Next
        addCellContent(formula.Tabela)
    End Sub

    Public Sub LimparTabela()
        'Limpar Tabela
        Table1.ColumnGroups.Clear()
        Table1.Body.Columns.Clear()
        Table1.RowGroups.Clear()
        Table1.Body.Rows.Clear()
    End Sub

    Private Sub addColumn(conf As ConfColumns)
        ' The body column and the header share the same width. For example, Tamanho 3.5 gives a
        ' 3.5 cm column and a 3.5 cm by 1.27 cm header box.
        Me.Table1.Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Unit.Cm(conf.Tamanho)))

        Dim tableGroup As New Telerik.Reporting.TableGroup()
        ' The group is named only when there is a title; Titulo must not be null, since Length is
        ' read on it.
        If conf.Titulo.Length > 0 Then
            tableGroup.Name = conf.Name
        End If
        Dim txt_headCol As New TextBox
        txt_headCol.Size = New SizeU(New Unit(conf.Tamanho, UnitType.Cm), Unit.Cm(1.2699999809265137))

        txt_headCol.Style.BackgroundColor = Color.FromArgb(75, 152, 127)

        txt_headCol.Style.BorderStyle.Default = BorderType.Double

        txt_headCol.Style.BorderColor.Default = Color.FromArgb(75, 152, 127)

        txt_headCol.Style.BorderColor.Bottom = Color.FromArgb(75, 152, 127)
        txt_headCol.Style.BorderColor.Right = Color.FromArgb(75, 152, 127)
        txt_headCol.Style.BorderColor.Top = Color.FromArgb(75, 152, 127)
        ' Every header except Posicao 0 gets a white left border, which draws a divider between
        ' adjacent green headers.
        If conf.Posicao > 0 Then
            txt_headCol.Style.BorderColor.Left = Color.White
        End If

        txt_headCol.Style.Color = Color.White
        txt_headCol.Style.Font.Bold = True
        txt_headCol.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        txt_headCol.Style.VerticalAlign = VerticalAlign.Middle


        txt_headCol.Value = conf.Titulo

        ' The textbox becomes the group's header item and is also registered in the table's Items
        ' collection.
        tableGroup.ReportItem = txt_headCol
        Me.Table1.ColumnGroups.Add(tableGroup)
        Me.Table1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {txt_headCol})
    End Sub

    Private Sub addCellContent(tabela As Table)
        Dim detailTableGroup As New Telerik.Reporting.TableGroup()
        detailTableGroup.Name = "detailTableGroup"
        ' A Grouping with no expression makes this a detail group; the per-row child groups hang
        ' under it.
        detailTableGroup.Groupings.Add(New Telerik.Reporting.Grouping(Nothing))

        Dim LinhaActual As Integer = 0
        Dim colunaActual As Integer = 0

        If tabela.Linhas Is Nothing OrElse tabela.Linhas.Count = 0 Then
            criaLinhaVazia(tabela)
            Return
        End If

        ' Rows are laid out by PosicaoLinha. LinhaActual is both the body row index and the suffix
        ' of its child group name, so the third row is index 2 with group tg2.
        For Each l As Row In tabela.Linhas.OrderBy(Function(x) x.PosicaoLinha)
            ' The body row is added before SetCellContent targets index LinhaActual.
            Table1.Body.Rows.Add(New Telerik.Reporting.TableBodyRow())
            Dim rowGroup = New Telerik.Reporting.TableGroup()
            rowGroup.Name = "tg" & LinhaActual.ToString()

            detailTableGroup.ChildGroups.Add(rowGroup)

            For Each c As Cell In l.Celulas.OrderBy(Function(x) x.PosicaoColuna)
                ' The definition supplies only the width. The target column is colunaActual, the
                ' cell's rank after sorting, so cells at positions 0 and 2 fill body columns 0 and
                ' 1.
                Dim coluna = tabela.DefColunas.FirstOrDefault(Function(x) x.Posicao = c.PosicaoColuna)

                Dim txt_valor As New Telerik.Reporting.TextBox()
                txt_valor.Value = c.Conteudo

                txt_valor.Style.BorderStyle.Default = BorderType.Double
                txt_valor.Style.BorderColor.Bottom = System.Drawing.Color.Silver
                txt_valor.Style.BorderColor.Right = System.Drawing.Color.Silver
                txt_valor.Style.BorderColor.Top = System.Drawing.Color.Silver
                txt_valor.Style.BorderColor.Left = System.Drawing.Color.Silver

                txt_valor.Style.VerticalAlign = VerticalAlign.Top

                ' CanGrow together with Multiline lets long content stretch the row past its 1.27
                ' cm starting height.
                txt_valor.CanGrow = True
                txt_valor.Multiline = True
                txt_valor.Size = New SizeU(New Unit(coluna.Tamanho, UnitType.Cm), Unit.Cm(1.2699999809265137))

                Me.Table1.Body.SetCellContent(LinhaActual, colunaActual, txt_valor, 1, 1)
                Table1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {txt_valor})
                colunaActual += 1
            Next
            colunaActual = 0
            LinhaActual += 1
        Next

        ' The detail group is attached only after all its child groups exist.
        Me.Table1.RowGroups.Add(detailTableGroup)
    End Sub

    Private Sub criaLinhaVazia(tabela As Table)
        Dim detailTableGroup As New Telerik.Reporting.TableGroup()
        detailTableGroup.Name = "detailTableGroup"
        detailTableGroup.Groupings.Add(New Telerik.Reporting.Grouping(Nothing))
        Dim colunaActual As Integer = 0

        ' The blank row and its cells use a fixed height of about 0.54 cm.
        Table1.Body.Rows.Add(New Telerik.Reporting.TableBodyRow(Unit.Cm(0.5417826771736145)))

        Dim rowGroup = New Telerik.Reporting.TableGroup()
        rowGroup.Name = "tg" & 0.ToString()

        detailTableGroup.ChildGroups.Add(rowGroup)
        For Each coluna As ConfColumns In tabela.DefColunas
            ' Width comes from the definition whose Posicao equals the loop counter, so each
            ' counter value from 0 up needs a matching Posicao. Here Tamanho is read in
            ' millimetres.
            Dim tamanho = tabela.DefColunas.FirstOrDefault(Function(x) x.Posicao = colunaActual).Tamanho

            Dim txt_valor As New TextBox()
            txt_valor.Size = New SizeU(New Unit(tamanho, UnitType.Mm), Unit.Cm(0.5417826771736145))
            txt_valor.Value = ""

            txt_valor.Style.BorderStyle.Default = BorderType.Double
            txt_valor.Style.BorderColor.Bottom = System.Drawing.Color.Silver
            txt_valor.Style.BorderColor.Right = System.Drawing.Color.Silver
            txt_valor.Style.BorderColor.Top = System.Drawing.Color.Silver
            txt_valor.Style.BorderColor.Left = System.Drawing.Color.Silver

            txt_valor.Style.VerticalAlign = VerticalAlign.Middle
            txt_valor.CanGrow = True
            Me.Table1.Body.SetCellContent(0, colunaActual, txt_valor)
            Table1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {txt_valor})
            colunaActual += 1
        Next
        colunaActual = 0

        Me.Table1.RowGroups.Add(detailTableGroup)
    End Sub

    ''' <summary>
    ''' Report data source; in this class only Tabela and EscondeObservacoes are read.
    ''' </summary>
    Public Class Formula
        Public Property Tabela As Table

        Public Property Notas As String
        Public Property Descricao As String
        Public Property Observacoes As String

        ''' <summary>
        ''' True when Observacoes is null or empty.
        ''' </summary>
        Public ReadOnly Property EscondeObservacoes As Boolean
            Get
                Return String.IsNullOrEmpty(Me.Observacoes)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A null or empty Linhas is treated by setToReport as having no rows.
    ''' </summary>
    Public Class Table
        Public Property DefColunas As List(Of ConfColumns)
        Public Property Linhas As List(Of Row)
    End Class
    Public Class Row
        Public Property Celulas As List(Of Cell)
        Public Property PosicaoLinha As Integer
    End Class

    Public Class Cell
        Public Property PosicaoColuna As Integer
        Public Property Conteudo As String
    End Class

    ''' <summary>
    ''' Posicao orders the headers and links cells through PosicaoColuna; Tamanho is the column
    ''' width.
    ''' </summary>
    Public Class ConfColumns
        Public Property Posicao As Integer
        Public Property Titulo As String
        Public Property Tamanho As Double
        Public Property Name As String
    End Class
End Class
