' A Telerik report showing lessons planned versus held per area. setToReport computes each row's
' deviation and an overall deviation, then binds the Formula to the report and its Tabela to
' Table1. EscondeObservacoes returns True for null or empty observations.
Partial Public Class PAA_003Tabela_EstruturaArea
    Inherits Telerik.Reporting.Report
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Class LinhaTabela
        Public Property EstruturaArea As String
        Public Property AulasPrevistas As Integer
        Public Property AulasRealizadas As Integer
        Public Property AulasNaoRealizadas As Integer
        Public Property Desvio As String
        Public Property TotalField As String
    End Class
    Public Class Formula
        Public Property Tabela As List(Of LinhaTabela)
        Public Property Descricao As String
        Public Property TituloCol1 As String
        Public Property Observacoes As String
    End Class
    Public Sub setToReport(ByVal formula As Formula)
        If formula Is Nothing Then
            Return
        End If

        If formula.Tabela IsNot Nothing Then
            ' The deviation is (held − planned) / planned × 100. VB's "/" divides as Double, so 8
            ' of 10 gives "-20.00%". A row with zero planned lessons gets an empty string instead
            ' of dividing by zero.
            formula.Tabela.ForEach(Sub(x) x.Desvio = If(x.AulasPrevistas = 0, String.Empty, ((x.AulasRealizadas - x.AulasPrevistas) / x.AulasPrevistas * 100).ToString("0.00") + "%"))

            Dim previstas = formula.Tabela.Sum(Function(x) x.AulasPrevistas)
            ' The total comes from the summed counts, not from averaging the row percentages, and
            ' it is copied into every row.
            Dim total = If(previstas = 0, String.Empty, ((formula.Tabela.Sum(Function(x) x.AulasRealizadas) - previstas) / previstas * 100).ToString("0.00") & "%")
            formula.Tabela.ForEach(Sub(x) x.TotalField = total)
        End If

        Me.col1.Value = formula.TituloCol1

        Me.DataSource = formula

        ' With no Tabela, the title and report data source are still set, but Table1 keeps its
        ' previous source.
        If formula.Tabela Is Nothing Then
            Return
        End If
        Me.Table1.DataSource = formula.Tabela
    End Sub

    Public Shared Function EscondeObservacoes(ByVal obs As String) As Boolean
        Return String.IsNullOrEmpty(obs)
    End Function
End Class
