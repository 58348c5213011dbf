''' <summary>
''' Builds a sample PAA02 report from fixed data, saves it as a PDF on the user's desktop and opens
''' it. exPAA02 drives the flow. It has Exemplo_preencheObjeto1 fill a list of data-source groups,
''' then sets the header, title and contact fields on a PAA02.LayoutReport. The list and the
''' layout's orientation flag go through AdicionarItemCaraterizacao.an, and that result goes with
''' the layout to LayoutRepor, whose returned bytes are written to disk. The function returns
''' Nothing both on success and after a caught exception.
''' </summary>
Public Class Ex_RelImprProp_PAA

    Function exPAA02() As Telerik.Reporting.Report
        Try
            'preencher objeto

            Dim layout As PAA02.LayoutReport = New PAA02.LayoutReport
            Dim GrupoObjetos As List(Of PAA02.PAA02_DataSource) = New List(Of PAA02.PAA02_DataSource)
            Dim GrupoObjeto As PAA02.PAA02_DataSource = New PAA02.PAA02_DataSource

            ' The list is a reference type, so groups the helper adds to it are visible here even
            ' though it is passed ByVal.
            Exemplo_preencheObjeto1(GrupoObjetos)


            With layout
                .DadosTitulo = New PAA02.LayoutReport.titulo With {.localizacao = Telerik.Reporting.Drawing.HorizontalAlign.Right, .Titulo = "Avaliação da atividade (participantes)"}

                .Agrupamento = "Agrupamento de Escolas de Vale Exemplo"
                .Morada = "Rua Exemplo, 100 - 0000-000 CIDADE EXEMPLO"
                .NomeRelatorio = "PAA02"
                ' The same flag is read back from the layout when calling an below, so the data
                ' preparation and the layout see one orientation setting.
                .Orientacao_folha_Landscape = False
                .AnoLetivo = "2014/2015"
                ' ImageConverter turns the embedded resource image into a Byte array, the form
                ' ImagemCabecalho is assigned here.
                .ImagemCabecalho = CType(New System.Drawing.ImageConverter().ConvertTo(My.Resources.MinisterioEducacao, GetType(Byte())), Byte())
                .NomeAtividade = "Atividade de espaçamento de texto e tal a ver se cabe o texto todo que quiser"
            End With

            Dim contatos As PAA02.LayoutReport.TodosContatos = New PAA02.LayoutReport.TodosContatos
            contatos.telefone = "200000000"
            contatos.email = "info@escola.example"
            contatos.fax = "200000001"
            ' Contatos is a collection, so more than one contact block could be added; this code
            ' adds one.
            layout.Contatos.Add(contatos)

            Dim dataSource As PAA02.AdicionarItemCaraterizacao = New PAA02.AdicionarItemCaraterizacao

            ' The file name is fixed, so each run replaces the previous relatorio.pdf on the
            ' desktop.
            Dim caminhoRelatorio As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "relatorio.pdf")
            System.IO.File.WriteAllBytes(caminhoRelatorio, layout.LayoutRepor(dataSource.an(GrupoObjetos, layout.Orientacao_folha_Landscape), layout))

            ' Starting a process with a file path opens the saved PDF with the program associated
            ' with its extension.
            System.Diagnostics.Process.Start(caminhoRelatorio)

        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Appends one PAA02_DataSource holding five Questao items to the given list. Each Questao has
    ''' a title and options that pair a label with a count stored as a string.
    ''' </summary>
    Private Sub Exemplo_preencheObjeto1(ByVal GrupoObjetos As List(Of PAA02.PAA02_DataSource))
        Dim Questao As PAA02.Questao = New PAA02.Questao
        Dim GrupoObjeto As PAA02.PAA02_DataSource = New PAA02.PAA02_DataSource

        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "Feminino", .Valor = "17"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "Masculino", .Valor = "11"})
        Questao.Titulo = "Distribuição por Género"
        GrupoObjeto.Itens.Add(Questao)


        ' A new Questao is created before each question, so the one already added to Itens is left
        ' unchanged.
        Questao = New PAA02.Questao
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "0", .Valor = "28"})
        Questao.Titulo = "Retenções"
        GrupoObjeto.Itens.Add(Questao)

        Questao = New PAA02.Questao
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "Trabalhador por conta própria sem despesas ou filhos", .Valor = "2"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "1234567890123456789012345678901234567890", .Valor = "1"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "Desempregado", .Valor = "1"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "CNfdsrerewrc rwewcrcewr rewrexwercwer", .Valor = "24"})
        ' Repeated labels are added as separate options, and nothing in this method merges them.
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "CNfdsrerewrc rwewcrcewr rewrexwercwer", .Valor = "24"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "CNfdsrerewrc rwewcrcewr rewrexwercwer", .Valor = "24"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "CNfdsrerewrc rwewcrcewr rewrexwercwer", .Valor = "24"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "CNfdsrerewrc rwewcrcewr rewrexwercwer", .Valor = "24"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "CNfdsrerewrc rwewcrcewr rewrexwercwer", .Valor = "24"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "FRA", .Valor = "24"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "FRA", .Valor = "24"})
        Questao.Titulo = "Distribuição por nacionalidade"
        GrupoObjeto.Itens.Add(Questao)

        Questao = New PAA02.Questao
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "13", .Valor = "5"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "14", .Valor = "17"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "15", .Valor = "3"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "16", .Valor = "1"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "17", .Valor = "2"})
        Questao.Titulo = "Distribuição por idade"
        GrupoObjeto.Itens.Add(Questao)

        Questao = New PAA02.Questao
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "A", .Valor = "8"})
        Questao.Opcoes.Add(New PAA02.Questao.Resposta With {.Designacao = "B", .Valor = "5"})
        Questao.Titulo = "Ase"

        GrupoObjeto.Itens.Add(Questao)

        ' The group is appended only after all five questions are in it, so each call adds exactly
        ' one entry to the list.
        GrupoObjetos.Add(GrupoObjeto)

    End Sub


End Class
