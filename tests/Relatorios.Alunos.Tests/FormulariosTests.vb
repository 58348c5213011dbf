''' <summary>
''' Tests that fill student report forms from their formula, data and constructor objects and check
''' what the forms show. SetFormula followed by SetVisibilidade hides the fields whose data is
''' blank, data objects report which parts of a record have lines, and constructors place fixed
''' values such as the report id or the document type.
''' </summary>
Public Class FormulariosTests
    <Fact>
    Public Sub EBBM00_shows_only_the_fields_its_data_fills()
        Dim r As New EBBM00()
        ' The second argument turns on the alternative format; the guardian name made only of a
        ' blank and the unset e-mail leave their fields hidden.
        r.SetFormula(New EBBM00.Formula With {.NomeAluno = "Ana Lima", .NomeEE = " ", .NumProcesso = "123"}, True)
        r.SetVisibilidade()

        Assert.True(r.FormatoAlternativo)
        Assert.True(r.txtNomeAluno.Visible)
        Assert.True(r.txtNumProcesso.Visible)
        Assert.False(r.txtNomeEE.Visible)
        Assert.False(r.txtEmail.Visible)
    End Sub

    <Fact>
    Public Sub EB230_prints_each_part_of_the_record_only_when_it_has_lines()
        Dim dados As New EB230.Dados
        dados.LinhasRegistoCidadaniaDesenvolvimento.Add(New EB230.RegistoCidadaniaDesenvolvimento With {.Projeto = "Horta", .Dominio = "Ambiente"})
        ' A list set to Nothing counts as having no lines, the same as an empty list.
        dados.LinhasRegistoCertificadoAluno = Nothing

        Assert.True(dados.TemRegistoCidadaniaDesenvolvimento)
        Assert.False(dados.TemRegistoCertificadoAluno)
        Assert.False(dados.TemRegistoAprendizagemIntegradaConteudosLingua)
        Dim r = New EB230(New EB230.Construtor With {.NomeAluno = "Ana"}).ToReport(New List(Of EB230.Dados) From {dados})
        ' ToReport binds the given list itself as the data source.
        Assert.Same(dados, DirectCast(r.DataSource, List(Of EB230.Dados)).Single())
        Assert.Equal("Ana", r.txtNomeAluno.Value)
    End Sub

    <Fact>
    Public Sub SEC008_prints_when_and_from_which_email_a_request_was_made_online()
        Dim pedido As New EB020.PedidoConsulta(New Date(2024, 9, 2, 10, 5, 0), "ee@escola.pt")
        Dim online As New SEC008_RequerimentoV2.Relatorio(True, pedido, "CS21")
        Dim papel As New SEC008_RequerimentoV2.Relatorio(False, pedido, "S08")

        ' An online request prints its time as dd-MM-yyyy HH:mm followed by the e-mail, and a
        ' paper request hides that field.
        Assert.Equal("02-09-2024 10:05 ee@escola.pt", online.txtPedidoConsulta.Value)
        Assert.True(online.txtPedidoConsulta.Visible)
        Assert.False(papel.txtPedidoConsulta.Visible)
        Assert.Equal("S08", papel.txtIDRelatorio.Value)
    End Sub

    <Fact>
    Public Sub EB209_is_titled_by_the_document_it_prints()
        Dim r As New EB209_RTP_PEI_PIT(EB209_RTP_PEI_PIT.Relatorio.PEI)
        r.SetToReport(New EB209_RTP_PEI_PIT.Dados With {.Nome = "Rui"})

        Assert.Equal("PEI", r.txtTipo.Value)
        ' txtNome holds an expression, which gives the name only when evaluated against the data
        ' source.
        Assert.Equal("Rui", ExpressionEvaluator.Evaluate(r.txtNome.Value, r.DataSource))
    End Sub
End Class
