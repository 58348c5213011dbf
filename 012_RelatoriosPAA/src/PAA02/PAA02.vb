Imports System.Data
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing

Namespace PAA02
    ''' <summary>
    ''' A question of an activity's evaluation, with the count of answers for each option (as text).
    ''' </summary>
    Public Class Questao
        Public Property Titulo As String
        ''' <summary>
        ''' Opcoes starts as an empty list, so a question without options gives an empty table and
        ''' its chart shows the NoDataMessage instead of bars.
        ''' </summary>
        Public Property Opcoes As New List(Of Resposta)

        Public Class Resposta
            Public Property Designacao As String
            ''' <summary>
            ''' The count is text; an turns it into the bar height with Val.
            ''' </summary>
            Public Property Valor As String
        End Class
    End Class

    ''' <summary>
    ''' One group of questions of the PAA02 report.
    ''' </summary>
    Public Class PAA02_DataSource
        ''' <summary>
        ''' Itens starts empty, so a group without questions adds nothing to the report.
        ''' </summary>
        Public Property Itens As New List(Of Questao)
    End Class

    ''' <summary>
    ''' Builds the body of the PAA02 report: for each question of each group, its title and a bar
    ''' chart of its options.
    ''' </summary>
    Public Class AdicionarItemCaraterizacao
        ''' <summary>
        ''' an stacks one title and chart block per question in a single detail section and returns
        ''' a report without header or footer; LayoutRepor adds those and renders it.
        ''' </summary>
        Public Function an(grupos As List(Of PAA02_DataSource), landscape As Boolean) As Report
            ' The width is A4 minus the two 1 cm side margins: 29.7 - 2 = 27.7 cm in landscape, 21
            ' - 2 = 19 cm in portrait.
            Dim rpt As New Report With {.Name = "PAA02", .Width = Unit.Cm(If(landscape, 27.7, 19))}
            rpt.PageSettings.Landscape = landscape
            rpt.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
            rpt.PageSettings.Margins = New MarginsU(Unit.Cm(1), Unit.Cm(1), Unit.Cm(1), Unit.Cm(1))

            Dim detail As New DetailSection With {.Name = "detail"}
            Dim topo = Unit.Cm(0)
            ' n counts questions across all groups, so the names txtQuestaoN and GraphN stay
            ' distinct; two groups of 3 and 2 questions give 1 to 5.
            Dim n = 0
            For Each grupo In grupos
                For Each questao In grupo.Itens
                    n += 1
                    Dim titulo As New TextBox With {.Name = "txtQuestao" & n, .Value = questao.Titulo,
                        .Location = New PointU(Unit.Cm(0), topo), .Size = New SizeU(rpt.Width, Unit.Cm(0.7))}
                    titulo.Style.Font.Bold = True

                    Dim t As New DataTable
                    t.Columns.Add("FieldName", GetType(String))
                    t.Columns.Add("TotalField", GetType(Decimal))
                    For Each opcao In questao.Opcoes
                        ' Val reads only the leading number and takes '.' as the decimal point
                        ' whatever the culture: "12 respostas" gives 12, "2,5" gives 2 and ""
                        ' gives 0.
                        t.Rows.Add(opcao.Designacao, CDec(Val(opcao.Valor)))
                    Next

                    Dim grafico As New Graph With {.Name = "Graph" & n, .DataSource = t, .NoDataMessage = "Sem dados a apresentar",
                        .Location = New PointU(Unit.Cm(0), topo + Unit.Cm(0.8)), .Size = New SizeU(rpt.Width, Unit.Cm(6))}
                    Dim categorias As New GraphGroup With {.Name = "categoryGroup1"}
                    ' The categories come from the FieldName column, so options with the same
                    ' Designacao fall in one category.
                    categorias.Groupings.Add(New Grouping("=Fields.FieldName"))
                    grafico.CategoryGroups.Add(categorias)
                    Dim eixos As New CartesianCoordinateSystem With {
                        .Name = "cartesianCoordinateSystem1",
                        .XAxis = New GraphAxis With {.Name = "GraphAxis1", .Scale = New CategoryScale()},
                        .YAxis = New GraphAxis With {.Name = "GraphAxis2", .Scale = New NumericalScale() With {.Minimum = 0}}}
                    grafico.CoordinateSystems.Add(eixos)
                    Dim serie As New BarSeries With {.CategoryGroup = categorias, .CoordinateSystem = eixos,
                        .Y = "=IsNull(Fields.TotalField, 0)", .DataPointLabel = "=Fields.TotalField"}
                    grafico.Series.Add(serie)

                    detail.Items.AddRange(New ReportItemBase() {titulo, grafico})
                    ' Each block takes 7.2 cm: a 0.8 cm title band, the 6 cm chart and a 0.4 cm
                    ' gap. Five questions end at 36 cm; with none, the detail height stays 0.
                    topo += Unit.Cm(7.2)
                Next
            Next
            detail.Height = topo
            rpt.Items.Add(detail)
            Return rpt
        End Function
    End Class

    ''' <summary>
    ''' The page layout of the PAA02 report: header (image, school group, address, title, activity,
    ''' school year), footer (contacts, report name) and orientation.
    ''' </summary>
    Public Class LayoutReport
        Public Class titulo
            Public Property Titulo As String
            Public Property localizacao As HorizontalAlign
        End Class

        Public Class TodosContatos
            Public Property telefone As String
            Public Property email As String
            Public Property fax As String
        End Class

        Public Property DadosTitulo As titulo
        Public Property Agrupamento As String
        Public Property Morada As String
        Public Property NomeRelatorio As String
        Public Property Orientacao_folha_Landscape As Boolean
        Public Property AnoLetivo As String
        Public Property ImagemCabecalho As Byte()
        Public Property NomeAtividade As String
        Public Property Contatos As New List(Of TodosContatos)

        ''' <summary>
        ''' Puts the layout's header and footer on the report and returns it rendered as PDF.
        ''' </summary>
        Public Function LayoutRepor(rpt As Report, layout As LayoutReport) As Byte()
            ' The header and footer take the width an chose, so their width matches the
            ' orientation passed to an.
            Dim largura = rpt.Width
            ' 5.5 cm holds the 2 cm image and the five text lines: they start at 2.1 cm and lie
            ' 0.65 cm apart, so the last one ends at 2.1 + 4 × 0.65 + 0.6 = 5.3 cm.
            Dim cabecalho As New PageHeaderSection With {.Name = "pageHeaderSection1", .Height = Unit.Cm(5.5)}
            Dim imagem As New PictureBox With {.Name = "pbImagemCabecalho", .Sizing = ImageSizeMode.ScaleProportional,
                .Location = New PointU(Unit.Cm(0), Unit.Cm(0)), .Size = New SizeU(largura, Unit.Cm(2))}
            ' Without bytes the picture box stays empty but still takes its 2 cm.
            If layout.ImagemCabecalho IsNot Nothing Then
                imagem.Value = System.Drawing.Image.FromStream(New IO.MemoryStream(layout.ImagemCabecalho))
            End If
            cabecalho.Items.Add(imagem)

            ' This array and nomes are paired by index, and the index sets each line's height. A
            ' missing value, including a missing DadosTitulo, shows as empty text.
            Dim linhas = New String() {layout.Agrupamento, layout.Morada, If(layout.DadosTitulo Is Nothing, Nothing, layout.DadosTitulo.Titulo), layout.NomeAtividade, layout.AnoLetivo}
            Dim nomes = New String() {"txtAgrupamento", "txtMorada", "txtTitulo", "txtNomeAtividade", "txtAnoLetivo"}
            For i = 0 To linhas.Length - 1
                Dim txt As New TextBox With {.Name = nomes(i), .Value = If(linhas(i), ""),
                    .Location = New PointU(Unit.Cm(0), Unit.Cm(2.1 + i * 0.65)), .Size = New SizeU(largura, Unit.Cm(0.6))}
                ' Only the title line gets bold and its own alignment, and only when DadosTitulo
                ' is set.
                If nomes(i) = "txtTitulo" AndAlso layout.DadosTitulo IsNot Nothing Then
                    txt.Style.TextAlign = layout.DadosTitulo.localizacao
                    txt.Style.Font.Bold = True
                End If
                cabecalho.Items.Add(txt)
            Next

            ' There is one 0.6 cm row per contact plus one for the report name: two contacts give
            ' 1.8 cm, with the name at 1.2 cm; no contacts give 0.6 cm.
            Dim rodape As New PageFooterSection With {.Name = "pageFooterSection1", .Height = Unit.Cm(0.6 * (layout.Contatos.Count + 1))}
            For i = 0 To layout.Contatos.Count - 1
                Dim c = layout.Contatos(i)
                rodape.Items.Add(New TextBox With {.Name = "txtContatos" & i, .Value = "Telf: " & c.telefone & "  Fax: " & c.fax & "  Email: " & c.email,
                    .Location = New PointU(Unit.Cm(0), Unit.Cm(i * 0.6)), .Size = New SizeU(largura, Unit.Cm(0.5))})
            Next
            rodape.Items.Add(New TextBox With {.Name = "txtNomeRelatorio", .Value = layout.NomeRelatorio,
                .Location = New PointU(Unit.Cm(0), Unit.Cm(layout.Contatos.Count * 0.6)), .Size = New SizeU(largura, Unit.Cm(0.5))})

            rpt.Items.Add(cabecalho)
            rpt.Items.Add(rodape)
            ' This orientation replaces the one an set, but the widths already computed stay as
            ' they are.
            rpt.PageSettings.Landscape = layout.Orientacao_folha_Landscape

            Dim fonte As New InstanceReportSource With {.ReportDocument = rpt}
            ' The PDF is rendered with no device settings, and only its bytes are returned.
            Return New Processing.ReportProcessor().RenderReport("PDF", fonte, Nothing).DocumentBytes
        End Function
    End Class
End Namespace
