' A Telerik report that lays out a table of rows with up to eight header captions that can be
' overridden. The constructor builds the designed layout and, when isPlanoTurma is true and dados
' is given, fills the page footer through Utils.setFooterPlanoTurma. setToReport binds a Formula
' to the report and its Tabela list to Table1. When Tabela is missing or empty, setToReport hides
' either the whole report or just the detail section, depending on Observacoes.
' AtivarModoPlanoTurma adds a title banner to the page header, and LimparTabela removes the
' table's structure.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing

Partial Public Class PAA_002Tabela
    Inherits Telerik.Reporting.Report
    Public Sub New(Optional ByVal isPlanoTurma As Boolean = False, Optional ByVal dados As Classes.Construtor = Nothing)
        InitializeComponent()

        ' The footer is set only when both conditions hold. Otherwise the designed footer stays as
        ' it is, and the Return has no further effect because nothing follows the If block.
        If isPlanoTurma AndAlso dados IsNot Nothing Then
            Utils.setFooterPlanoTurma(Me.pageFooterSection1, dados)
        Else
            Return
        End If
    End Sub

    Public Sub setToReport(ByVal formula As Formula)
        ' A Nothing formula leaves the report unbound, with every designer default in place.
        If formula Is Nothing Then
            Return
        End If
        Me.DataSource = formula

        ' This branch runs only when Tabela has at least one row. An empty list is handled the
        ' same way as Nothing and goes to the Else branch.
        If Not (formula.Tabela Is Nothing OrElse Not formula.Tabela.Any()) Then
            Me.Table1.DataSource = formula.Tabela
            ' Without CabTabela the table keeps the header captions set in the designer.
            If formula.CabTabela Is Nothing Then
                Return
            End If

            ' Each caption is replaced only when its text has a non-whitespace character. For
            ' example, Col3 = " " keeps the designer caption for col3.
            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col1) Then
                Me.col1.Value = formula.CabTabela.Col1
            End If

            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col2) Then
                Me.col2.Value = formula.CabTabela.Col2
            End If

            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col3) Then
                Me.col3.Value = formula.CabTabela.Col3
            End If

            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col4) Then
                Me.col4.Value = formula.CabTabela.Col4
            End If

            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col5) Then
                Me.col5.Value = formula.CabTabela.Col5
            End If

            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col6) Then
                Me.col6.Value = formula.CabTabela.Col6
            End If

            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col7) Then
                Me.col7.Value = formula.CabTabela.Col7
            End If

            If Not String.IsNullOrWhiteSpace(formula.CabTabela.Col8) Then
                Me.col8.Value = formula.CabTabela.Col8
            End If

        Else
            ' EscondeObservacoes is true when Observacoes is null or empty, and in that case the
            ' entire report is hidden. When Observacoes has text, only the detail section is
            ' collapsed to zero height, so the other sections still render.
            If formula.EscondeObservacoes Then
                Me.Visible = False
            Else
                Me.detail.Visible = False
                Me.detail.Height = New Telerik.Reporting.Drawing.Unit(0.0R)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Each call appends a new fill-docked panel to pageHeaderSection1, so calling it twice adds
    ''' two banners.
    ''' </summary>
    Public Sub AtivarModoPlanoTurma(ByVal titulo As String)
        Dim txt As New Telerik.Reporting.TextBox()

        txt.Docking = DockingStyle.Fill
        txt.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0.00010012308484874666R), Telerik.Reporting.Drawing.Unit.Cm(0.00010012308484874666R))
        txt.Name = "txtPAA"
        ' This width matches the panel's width below, so the text box fills the panel exactly.
        txt.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(276.9990234375R), Telerik.Reporting.Drawing.Unit.Cm(0.9401001453399658R))
        txt.Style.Font.Bold = True
        txt.Style.Font.Size = Telerik.Reporting.Drawing.Unit.Point(12.0R)
        txt.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        txt.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        txt.Value = titulo

        Dim pnl As New Telerik.Reporting.Panel()
        pnl.Docking = DockingStyle.Fill
        pnl.Items.AddRange(New ReportItemBase() {txt})
        pnl.Location = New Telerik.Reporting.Drawing.PointU(Telerik.Reporting.Drawing.Unit.Cm(0R), Telerik.Reporting.Drawing.Unit.Cm(0R))
        pnl.Name = "PanelPAA"
        pnl.Size = New Telerik.Reporting.Drawing.SizeU(Telerik.Reporting.Drawing.Unit.Mm(276.9990234375R), Telerik.Reporting.Drawing.Unit.Cm(0.9401001453399658R))

        Me.pageHeaderSection1.Items.AddRange(New ReportItemBase() {pnl})
    End Sub

    ''' <summary>
    ''' Column groups and body columns are cleared together, and so are row groups and body rows, so
    ''' the group and body collections stay the same size as each other.
    ''' </summary>
    Public Sub LimparTabela()
        Me.Table1.ColumnGroups.Clear()
        Me.Table1.Body.Columns.Clear()

        Me.Table1.RowGroups.Clear()
        Me.Table1.Body.Rows.Clear()

    End Sub
    Public Class Formula

        Public Property Tabela As List(Of LinhaTabela)
        Public Property Descricao As String
        Public Property CabTabela As CabTabela

        Public Property Observacoes As String
        Public ReadOnly Property EscondeObservacoes As Boolean
            Get
                ' Whitespace-only Observacoes counts as present here, because this check uses
                ' IsNullOrEmpty rather than IsNullOrWhiteSpace.
                Return String.IsNullOrEmpty(Me.Observacoes)
            End Get
        End Property

    End Class

    Public Class CabTabela
        Public Property Col1 As String
        Public Property Col2 As String
        Public Property Col3 As String
        Public Property Col4 As String
        Public Property Col5 As String
        Public Property Col6 As String
        Public Property Col7 As String
        Public Property Col8 As String
    End Class

    ''' <summary>
    ''' Each instance is one item of Formula.Tabela, which setToReport binds to Table1.
    ''' </summary>
    Public Class LinhaTabela
        Public Property Mes As String
        Public Property Data As String
        Public Property Atividade As String
        Public Property DescricaoResumida As String
        Public Property Dinamizador As String
        Public Property PublicoAlvo As String
        Public Property CustoEscola As String
        Public Property ObjetivosPE As String
        Public Property AtividadeCancelada As Boolean
    End Class
End Class
