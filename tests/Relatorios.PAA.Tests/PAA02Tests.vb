''' <summary>
''' Builds a landscape characterisation report from one group holding one question with two answers,
''' and checks that the question title lands in txtQuestao1 and that the answer values reach
''' Graph1's data table as decimals. It then fills a LayoutReport with a title, an alignment,
''' contacts and a header image, and runs LayoutRepor. LayoutRepor must throw NotSupportedException,
''' but only after the title, contacts and image items have already been set. The assertions after
''' the throw therefore read the layout as it stood when the call failed.
''' </summary>
Public Class PAA02Tests
    <Fact>
    Public Sub Builds_a_chart_per_question_and_lays_out_the_page_before_rendering()
        Dim questao As New PAA02.Questao With {.Titulo = "Distribuição por Género"}
        questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "Feminino", .Valor = "17"})
        questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "Masculino", .Valor = "11"})
        Dim grupo As New PAA02.PAA02_DataSource
        grupo.Itens.Add(questao)
        Dim r = New PAA02.AdicionarItemCaraterizacao().an(New List(Of PAA02.PAA02_DataSource) From {grupo}, True)

        Assert.True(r.PageSettings.Landscape)
        Assert.Equal("Distribuição por Género", Find(Of TextBox)(r, "txtQuestao1").Value)
        Dim valores = DirectCast(Find(Of Graph)(r, "Graph1").DataSource, System.Data.DataTable).Rows.Cast(Of System.Data.DataRow).Select(Function(x) CDec(x("TotalField")))
        Assert.Equal({17D, 11D}, valores)

        Dim layout As New PAA02.LayoutReport With {.NomeRelatorio = "PAA02",
            .DadosTitulo = New PAA02.LayoutReport.titulo With {.Titulo = "Avaliação", .localizacao = Telerik.Reporting.Drawing.HorizontalAlign.Right},
            .ImagemCabecalho = CType(New System.Drawing.ImageConverter().ConvertTo(Global.Relatorios.PAA.My.Resources.MinisterioEducacao, GetType(Byte())), Byte())}
        layout.Contatos.Add(New PAA02.LayoutReport.TodosContatos With {.telefone = "200", .email = "e@x.pt", .fax = "201"})
        ' No renderer here: the stand-in refuses once the layout is in place.
        Assert.Throws(Of NotSupportedException)(Function() layout.LayoutRepor(r, layout))
        Dim titulo = Find(Of TextBox)(r, "txtTitulo")
        Assert.Equal("Avaliação", titulo.Value)
        Assert.Equal(Telerik.Reporting.Drawing.HorizontalAlign.Right, titulo.Style.TextAlign)
        ' Contacts are joined as phone, then fax, then email, with two spaces between parts,
        ' although the object lists email before fax.
        Assert.Equal("Telf: 200  Fax: 201  Email: e@x.pt", Find(Of TextBox)(r, "txtContatos0").Value)
        Assert.NotNull(Find(Of PictureBox)(r, "pbImagemCabecalho").Value)
    End Sub
End Class
