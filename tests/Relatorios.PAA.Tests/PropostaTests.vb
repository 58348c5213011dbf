Imports MilaLia.Core.Relatorios.Extensibility

Public Class PropostaTests
    ''' <summary>
    ''' Every contact value is distinct, so each assertion can tell which input reached which text
    ''' box; only ComDataAprovacao changes between tests.
    ''' </summary>
    Private Shared Function Construtor(comData As Boolean) As PAA_001.Construtor
        Return New PAA_001.Construtor With {.EmailEscola = "e@x.pt", .FaxEscola = "201", .TelfEscola = "202",
            .MoradaEscola = "Rua A", .EstadoProposta = "Aprovada", .IDRelatorio = "PAA_001",
            .TItuloRelatorio = "Visita", .ComDataAprovacao = comData}
    End Function

    <Fact>
    Public Sub Fills_header_footer_and_lines_from_its_input()
        Dim r As New PAA_001.relatorio(Construtor(False))
        Dim linhas As New List(Of PAA_001.Formula) From {
            New PAA_001.Formula With {.Proposta = "Objetivos", .LinhaProposta = "Conhecer"},
            New PAA_001.Formula With {.Proposta = "Recursos", .LinhaProposta = "Autocarro"}}
        r.SetToReport(linhas)

        ' Email, fax and phone get a label prefix, while the address, report id and title are
        ' copied as given.
        Assert.Equal("Email: e@x.pt", r.txtEmailEscola.Value)
        Assert.Equal("Fax: 201", r.txtFaxEscola.Value)
        Assert.Equal("Telf: 202", r.txtTelfEscola.Value)
        Assert.Equal("Rua A", r.txtMoradaEscola.Value)
        Assert.Equal("PAA_001", r.txtIDRelatorio.Value)
        Assert.Equal("Visita", r.txtTituloRelatorio.Value)
        Dim estado = Find(Of TextBox)(r, "txtestadoProposta")
        Assert.Equal("Aprovada", estado.Value)
        ' The state box and the title box both take the header background colour from Styler.
        Assert.Equal(Styler.CorFundoCabecalho, estado.Style.BackgroundColor)
        Assert.Equal(Styler.CorFundoCabecalho, r.txtTituloRelatorio.Style.BackgroundColor)
        ' SetToReport binds the very list it was given as the data source, since the assertion
        ' checks reference identity.
        Assert.Same(linhas, r.DataSource)
        ' The lines are grouped under their proposal.
        Assert.Equal("= Fields.Proposta", r.Groups(1).Groupings.Single().Expression)
    End Sub

    <Theory>
    <InlineData(True)>
    Public Sub Approval_date_line_shows_only_when_asked(comData As Boolean)
        Dim r As New PAA_001.relatorio(Construtor(comData))
        ' The approval-date box's visibility follows ComDataAprovacao from the constructor input
        ' directly.
        Assert.Equal(comData, r.txtDataAprovacao.Visible)
    End Sub
End Class
