Imports Telerik.Reporting.Drawing

Public Class UtilsTests
    <Fact>
    Public Sub White_space_fills_the_A4_page_left_by_the_shown_sections()
        Dim a As New DetailSection With {.Height = Unit.Cm(10)}
        Dim b As New ReportHeaderSection With {.Height = Unit.Mm(120)}
        Dim escondida As New ReportFooterSection With {.Height = Unit.Cm(5)}
        Dim branco As New PageFooterSection With {.Visible = False}
        ' The first list's sections are forced visible and the second list's hidden. The shown
        ' sections use 10 cm + 120 mm = 22 cm, which leaves 7.5 cm for the filler, and its height
        ' is set in centimetres.
        Utils.SetWhiteSpaceA4({a, b}, {escondida}, branco)

        Assert.True(a.Visible AndAlso b.Visible AndAlso branco.Visible)
        Assert.False(escondida.Visible)
        Assert.Equal(UnitType.Cm, branco.Height.Type)
        Assert.Equal(7.5, branco.Height.Value, 6)
    End Sub

    <Fact>
    Public Sub School_data_goes_into_the_items_named_for_it()
        DadosComuns.Escola.Morada = "Rua A"
        DadosComuns.Escola.Telefone = "202"
        DadosComuns.Escola.Email = "e@x.pt"
        Dim r As New PAA_001.relatorio(New PAA_001.Construtor)
        ' SetDadosComuns copies the shared DadosComuns.Escola values into the report's items by
        ' name, adding the same "Telf: " and "Email: " prefixes the report constructor uses.
        Utils.SetDadosComuns(r)

        Assert.Equal("Rua A", r.txtMoradaEscola.Value)
        Assert.Equal("Telf: 202", r.txtTelfEscola.Value)
        Assert.Equal("Email: e@x.pt", r.txtEmailEscola.Value)
    End Sub

    <Fact>
    Public Sub ToHtml_escapes_the_ampersand_first_and_breaks_only_CrLf()
        ' The ampersand is escaped first, so an existing &lt; turns into &amp;lt;. Only CR LF
        ' pairs become <br />, a lone LF stays as is, and whitespace-only input yields an empty
        ' string.
        Assert.Equal("a&amp;lt;b<br />c" & vbLf & "d", Utils.ToHtml("a&lt;b" & vbCrLf & "c" & vbLf & "d"))
        Assert.Equal("", Utils.ToHtml(" "))
    End Sub
End Class
