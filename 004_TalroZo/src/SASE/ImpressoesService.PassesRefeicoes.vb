' Builds report tables for the SASE area of ImpressoesService from pass and canteen data.
' PreencheTabelaST14 turns a list of transport passes into rows by pass type and entry location,
' with per-year counts, a total and a separate count of older pupils in the Ano7 column. It looks
' up each location's parish and each pupil's age through TransportesService,
' EnsinoBasico.UtilService and GLOBAL_.UtilService. PreencheTabelaSAS05 reads one meal day's
' dishes and products through SubSonic queries on DALSASE.DB and groups that day's meal tickets by
' escalão and price. It returns four tables: dish detail, ticket counts, totals and fines. The two
' functions share no state, and each builds new tables on every call.
Imports System.Drawing
Imports SubSonic
Imports TalroZo.DALDTOsSASE
Imports TalroZo.REFEITORIO.Senhas
Imports MilaLia.Utilizadores
Imports InovarDal.DALSASE
Imports InovarDal
Imports InovarDal.DALMISI
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Web.Imagens
Imports OTPNET
Imports RestSharp
Imports ServiceStack.Text
Imports System.Security.Cryptography
Imports MilaLia.Core.Web.Utils
Imports System.Web
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Web
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace SASE
Partial Public Class ImpressoesService

#Region "Mapas ST"

    ''' <summary>
    ''' Each pass goes into one column chosen by FK_AnoEscolar: 0 to 5 go to Ano1 to Ano6, 11 goes
    ''' to Ano7, 7, 8, 9 and 14 go to Ano8 to Ano11, and 16 to 19 inclusive go to Ano12. A pass with
    ''' any other value is counted in no column and not in Total.
    ''' </summary>
    Public Function PreencheTabelaST14(ByVal lpasses As List(Of DTOPasseTransporteV2)) As DataTable

        Dim myTTService As New TransportesService

        'Cria Tabela de Retorno
        Dim dtRetorno As New DataTable
        dtRetorno.Columns.Add("Tipo", GetType(String))
        dtRetorno.Columns.Add("Freguesia", GetType(String))
        dtRetorno.Columns.Add("LocalEntrada", GetType(String))
        dtRetorno.Columns.Add("Ano1", GetType(Integer))
        dtRetorno.Columns.Add("Ano2", GetType(Integer))
        dtRetorno.Columns.Add("Ano3", GetType(Integer))
        dtRetorno.Columns.Add("Ano4", GetType(Integer))
        dtRetorno.Columns.Add("Ano5", GetType(Integer))
        dtRetorno.Columns.Add("Ano6", GetType(Integer))
        dtRetorno.Columns.Add("Ano7", GetType(Integer))
        dtRetorno.Columns.Add("Ano8", GetType(Integer))
        dtRetorno.Columns.Add("Ano9", GetType(Integer))
        dtRetorno.Columns.Add("Ano10", GetType(Integer))
        dtRetorno.Columns.Add("Ano11", GetType(Integer))
        dtRetorno.Columns.Add("Ano12", GetType(Integer))
        dtRetorno.Columns.Add("Total", GetType(Integer))
        'Quantos alunos existem com idades maiores de 12 anos, que beneficiam de transporte
        dtRetorno.Columns.Add("Ano7Maior12", GetType(Integer))


        dtRetorno.AcceptChanges()

        'Criar Dicionário com a freguesia de cada Local de Entrada da lista de passes
        'Frequesia
        Dim dlfreguesias As Dictionary(Of Integer, Integer) = myTTService.GetlistaIdsFreguesiaPorListaIdsLocalEntrada((From x In lpasses Select x.FK_LocalEntrada).Distinct().ToList())

        ' dlfreguesias maps each distinct entry-location id to its parish id, and llocaisentrada
        ' maps each distinct parish id to its Freguesias_Misi record. A location whose parish id
        ' is absent from llocaisentrada is never visited by the loops below.
        Dim llocaisentrada As Dictionary(Of Integer, DALMISI.Freguesias_Misi) = EnsinoBasico.UtilService.HashFrequesia((From x In dlfreguesias.Values).Distinct().ToList())

        'Idades Alunos.
        Dim myUtilsService As New GLOBAL_.UtilService
        ' Ages are fetched once, only for pupils with a pass at FK_AnoEscolar 11, because that is
        ' the only column where age is used. The result is keyed by FK_Aluno.
        Dim lpassesEF As List(Of DTOPasseTransporteV2) = lpasses.FindAll(Function(x) x.FK_AnoEscolar = 11)
        Dim dlidadesalunos = myUtilsService.GetIdadesAluno((From x In lpassesEF Select x.FK_Aluno).Distinct().ToList())

        'Iterar sobre os vários tipos de passes.
        For Each tipopasse In (From x In lpasses Select x.Nome_TiposPasses).Distinct()
            ' Pass types other than PM and PA keep an empty Tipo but still produce rows.
            Dim ntipopasse As String = ""
            Select Case tipopasse
                Case "PM"
                    ntipopasse = "Passe Mensal"
                Case "PA"
                    ntipopasse = "Passe Anual"
            End Select

            'Iterar sobre as freguesias
            For Each freguesia In llocaisentrada
                ' Visits only the entry locations whose parish is the current one, so rows come
                ' out grouped by pass type, then parish, then location.
                For Each lentrada In (From x In dlfreguesias Where x.Value = freguesia.Key)

                    Dim bano1 As Integer = 0
                    Dim bano2 As Integer = 0
                    Dim bano3 As Integer = 0
                    Dim bano4 As Integer = 0
                    Dim bano5 As Integer = 0
                    Dim bano6 As Integer = 0
                    Dim bano7 As Integer = 0
                    Dim bano8 As Integer = 0
                    Dim bano9 As Integer = 0
                    Dim bano10 As Integer = 0
                    Dim bano11 As Integer = 0
                    Dim bano12 As Integer = 0
                    Dim btot As Integer = 0
                    Dim bano7mais12 As Integer = 0

                    'Recolhe passes do tipo de passe correspondente e do Local de Entrada
                    Dim lpassesaux As List(Of DTOPasseTransporteV2) = lpasses.FindAll(Function(x) x.Nome_TiposPasses = tipopasse And x.FK_LocalEntrada = lentrada.Key)

                    ' Skips locations with no pass of this type, so the table never holds a row
                    ' for a type and location pair without passes.
                    If lpassesaux.Count = 0 Then
                        Continue For
                    End If

                    'Nome Local Entrada
                    Dim nlocalentrada As String = lpassesaux.FirstOrDefault().Nome_LocalEntrada

                    'Recolhe passes dos anos 7 a 12
                    Dim lpassesefaux As List(Of DTOPasseTransporteV2) = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 11)

                    'Ciclos Iniciais
                    bano1 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 0).Count
                    bano2 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 1).Count
                    bano3 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 2).Count
                    bano4 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 3).Count
                    bano5 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 4).Count
                    bano6 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 5).Count

                    ' Ano7 starts as every pass at FK_AnoEscolar 11 for this location; older
                    ' pupils are taken out further down.
                    bano7 = lpassesefaux.Count

                    'Ciclos Finais.
                    bano8 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 7).Count
                    bano9 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 8).Count
                    bano10 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 9).Count
                    bano11 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar = 14).Count

                    'passes ensino Secundário
                    bano12 = lpassesaux.FindAll(Function(x) x.FK_AnoEscolar >= 16 And x.FK_AnoEscolar <= 19).Count


                    Dim llpassesidades As List(Of Integer) = (From x In lpassesefaux Select x.FK_Aluno).ToList()

                    'Retira os alunos que têm mais de 12 anos ao 9/9.
                    bano7mais12 = (From x In dlidadesalunos Where llpassesidades.Contains(x.Key) And x.Value >= 12).Count
                    ' bano7mais12 counts matching age entries, one per pupil, while bano7 counts
                    ' passes. Example: 5 passes at FK_AnoEscolar 11 for 5 pupils, two of them aged
                    ' 12 or more, give Ano7 = 3 and Ano7Maior12 = 2. Total is summed after the
                    ' subtraction, so it includes the 3 but not the 2.
                    bano7 -= bano7mais12
                    btot = bano1 + bano2 + bano3 + bano4 + bano5 + bano6 + bano7 + bano8 + bano9 + bano10 + bano11 + bano12

                    ' Values are passed by position in column order, so adding, removing or
                    ' reordering a column above needs the same change here.
                    dtRetorno.Rows.Add(New Object() {ntipopasse, freguesia.Value.Freguesia, nlocalentrada,
                                                     bano1, bano2, bano3, bano4, bano5, bano6,
                                                     bano7, bano8, bano9, bano10, bano11,
                                                     bano12, btot, bano7mais12})
                Next
            Next
        Next

        Return dtRetorno
    End Function

    ''' <summary>
    ''' Returns the tables in the fixed order: dish detail, ticket counts (dtDescontos), totals,
    ''' fines. lmultas must hold at least four values, used as pupils' fine count, pupils' fine
    ''' price, others' fine count and others' fine price.
    ''' </summary>
    Public Function PreencheTabelaSAS05(ByVal dia As String, ByVal idrefeicaodia As Integer, lmultas As List(Of Double), ByVal anolectivo As Integer) As List(Of DataTable)
        Dim dtRetorno As New DataTable
        dtRetorno.Columns.Add("Tipo", GetType(String))
        dtRetorno.Columns.Add("Designacao", GetType(String))
        dtRetorno.Columns.Add("PrecoUnit", GetType(Double))
        dtRetorno.Columns.Add("PrecoTot", GetType(Double))
        dtRetorno.Columns.Add("NomePrato", GetType(String))
        dtRetorno.Columns.Add("QtTexto", GetType(String))
        dtRetorno.Columns.Add("Descricao", GetType(String))
        dtRetorno.AcceptChanges()
        Dim dtDescontos As New DataTable
        dtDescontos.Columns.Add("Tipo", GetType(String))
        dtDescontos.Columns.Add("Refeicoes", GetType(Integer))
        dtDescontos.Columns.Add("Preco", GetType(Double))
        dtDescontos.AcceptChanges()

        ' Clone copies only the Tipo, Refeicoes and Preco columns, so the fines table shares the
        ' counts layout but starts with no rows.
        Dim dtMultas As DataTable = dtDescontos.Clone

        Dim dtTotais As New DataTable
        dtTotais.Columns.Add("totalrefeicoes", GetType(Integer))
        dtTotais.Columns.Add("receitastotal", GetType(Double))
        dtTotais.Columns.Add("totalmultas", GetType(Integer))
        dtTotais.Columns.Add("receitasmultas", GetType(Double))
        dtTotais.Columns.Add("receitassomadas", GetType(Double))


        ' Fetches the dishes of the given meal day with their dish-type name. The aliases
        ' tipoprato, descprato and idrefeicaoprato are the column names read further down.
        Dim dt As DataTable = DALSASE.DB.Select(TipoPrato.Columns.NomeTipoPrato + " tipoprato",
                                                RefeicaoPrato.Columns.DescricaoPrato + " descprato",
                                                RefeicaoPrato.Columns.Pk_RefeicaoPrato + " idrefeicaoprato").From(RefeicaoPrato.Schema).
                    InnerJoin(TipoPrato.Pk_TipoPratoColumn, RefeicaoPrato.Fk_TipoPratoColumn).
                    InnerJoin(RefeicaoDium.Pk_RefeicaoDiaColumn, RefeicaoPrato.Fk_RefeicaoDiaColumn).
                    Where(RefeicaoDium.Columns.Pk_RefeicaoDia).IsEqualTo(idrefeicaodia).ExecuteDataSet.Tables(0)

        dt.UnNullify()

        ' Collects every dish id of the day for the In clause of the product query.
        Dim llistaIdsrefeicaoprato As List(Of Integer) = (From dr As DataRow In dt.Select Select CInt(dr.Item("idrefeicaoprato"))).ToList

        ' Loads the products of all those dishes in one query; pkrefeicaoprato lets the dish loop
        ' match each product back to its dish.
        Dim dtProdutos As DataTable = DALSASE.DB.Select(Produto.Columns.NomeProduto + " nomeproduto",
                                                    RefeicaoPratosProduto.Columns.QuantidadeUsada + " quantidade",
                                                    RefeicaoPratosProduto.Columns.PrecoUnitario + " precounit",
                                                    RefeicaoPratosProduto.Columns.PrecoTotal + " precototal",
                                                    RefeicaoPrato.Columns.Pk_RefeicaoPrato + " pkrefeicaoprato").From(RefeicaoPratosProduto.Schema).
                        InnerJoin(RefeicaoPrato.Pk_RefeicaoPratoColumn, RefeicaoPratosProduto.Fk_RefeicaoPratoColumn).
                        InnerJoin(ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn, RefeicaoPratosProduto.Fk_ProdutoConfiguracaoColumn).
                        InnerJoin(Produto.Pk_ProdutoColumn, ProdutoConfiguracao.Fk_ProdutoColumn).
                        Where(RefeicaoPratosProduto.Columns.Fk_RefeicaoPrato).
                        In(llistaIdsrefeicaoprato).ExecuteDataSet.Tables(0)

        dtProdutos.UnNullify()

        'obter Lista de Senhas
        Dim listasenhas As List(Of DTORefeitorioSenha) = New RefeitorioService().GetRefeitorioSenhas(idrefeicaodia, anolectivo)

        Dim Dict_tipossenhas_senhas As Dictionary(Of String, List(Of Double))

        Dim dict_escalao_nrefeicoes As Dictionary(Of String, Integer)

        ' From anolectivo 2017 on, escalão C is reported as S/D and POPHC as POPHS. Nome_Escalao
        ' is changed on the ticket objects themselves, before they are grouped.
        If anolectivo >= 2017 Then
            For Each senha As DTORefeitorioSenha In listasenhas.Where(Function(x) New String() {"C", "POPHC"}.Contains(x.Nome_Escalao))

                If senha.Nome_Escalao = "C" Then
                    senha.Nome_Escalao = "S/D"
                End If

                If senha.Nome_Escalao = "POPHC" Then
                    senha.Nome_Escalao = "POPHS"
                End If
            Next

        End If

        'Tipo, Designacao, Precos Unitario Total, Nome Prato, Quantidade
        For Each dr As DataRow In dt.Rows
            Dim idrefprato As Integer = CInt(dr.Item("idrefeicaoprato"))
            ' Filters the products by the integer dish id. A dish without products still gets one
            ' row, with empty designation, zero prices and quantity 0, so every dish appears in
            ' the report.
            Dim dpratos() As DataRow = dtProdutos.Select("pkrefeicaoprato = " & CStr(idrefprato))
            If dpratos.Count > 0 Then
                For Each dtproduto As DataRow In dpratos
                    ' On product rows Descricao repeats the dish description, while the
                    ' placeholder row leaves it empty.
                    dtRetorno.Rows.Add(CStr(dr.Item("tipoprato")), CStr(dtproduto.Item("nomeproduto")), CDbl(dtproduto.Item("precounit")), CDbl(dtproduto.Item("precototal")), CStr(dr.Item("descprato")), CStr(dtproduto.Item("quantidade")), dr.Item("descprato"))
                Next
            Else
                dtRetorno.Rows.Add(CStr(dr.Item("tipoprato")), "", 0, 0, CStr(dr.Item("descprato")), 0, "")
            End If
        Next

        ' Filled by the three calls below, keyed by group. Later code reads item (0) of each list
        ' as the unit price and item (1) as the meal count.
        Dict_tipossenhas_senhas = New Dictionary(Of String, List(Of Double))
        'Retirados os custos relativos a outros utentes
        Retira_PrecoSenha_E_NRefeicoes_LSenhas_OutrosUtentes(New List(Of String) From {"OAL"}, listasenhas, Dict_tipossenhas_senhas, "Outros Alunos")
        Retira_PrecoSenha_E_NRefeicoes_LSenhas_OutrosUtentes(New List(Of String) From {"P", "F"}, listasenhas, Dict_tipossenhas_senhas, "Professores/Funcionários")
        Retira_PrecoSenha_E_NRefeicoes_LSenhas_OutrosUtentes(New List(Of String) From {"OUT"}, listasenhas, Dict_tipossenhas_senhas, "Outros Utentes")

        dict_escalao_nrefeicoes = New Dictionary(Of String, Integer)
        For Each senha As DTORefeitorioSenha In listasenhas

            ' Tickets are grouped by escalão and price together, so one escalão sold at two prices
            ' keeps two entries. For example, two tickets for A at price 0 with 10 and 5 meals
            ' give "A#0" = 15. CStr formats the price with the current culture.
            Dim s As String = senha.Nome_Escalao & "#" & CStr(senha.Preco_Senha)
            If dict_escalao_nrefeicoes.ContainsKey(s) Then
                dict_escalao_nrefeicoes(s) += senha.Refeicoes_Marcadas
            Else
                dict_escalao_nrefeicoes.Add(s, senha.Refeicoes_Marcadas)
            End If

        Next

        ' Each call labels one group of escalões; A is reported together with NEEA, and B together
        ' with NEEB.
        Preenche_Escalao_Preco_Senhas(dtDescontos, "Alunos com Escalão A", New List(Of String) From {"A", "NEEA"}, dict_escalao_nrefeicoes)
        Preenche_Escalao_Preco_Senhas(dtDescontos, "Alunos com Escalão B", New List(Of String) From {"B", "NEEB"}, dict_escalao_nrefeicoes)

        Preenche_Escalao_Preco_Senhas(dtDescontos, "Alunos Não Subsídiados", New List(Of String) From {"S/D"}, dict_escalao_nrefeicoes)

        ' POPH labels depend on the school year through GetConversionTipoEscalaoPOPH, and If(...,
        ' "") keeps the label text when that call returns Nothing.
        Preenche_Escalao_Preco_Senhas(dtDescontos, "Alunos com Escalão " & If(New EscaloesService().GetConversionTipoEscalaoPOPH(anolectivo, "POPHA"), ""), New List(Of String) From {"POPHA"}, dict_escalao_nrefeicoes)
        Preenche_Escalao_Preco_Senhas(dtDescontos, "Alunos com Escalão " & If(New EscaloesService().GetConversionTipoEscalaoPOPH(anolectivo, "POPHB"), ""), New List(Of String) From {"POPHB"}, dict_escalao_nrefeicoes)
        Preenche_Escalao_Preco_Senhas(dtDescontos, "Alunos " & New EscaloesService().GetConversionTipoEscalaoPOPH(anolectivo, "POPH") & " Sem Escalão", New List(Of String) From {"POPHS"}, dict_escalao_nrefeicoes)

        ' Each fines row stores a count in Refeicoes and a unit price in Preco, taken from lmultas
        ' in pairs.
        dtMultas.Rows.Add("Multas Alunos", lmultas(0), lmultas(1))
        dtMultas.Rows.Add("Multas Outros", lmultas(2), lmultas(3))

        Dim ntotalrefeicoes As Integer = 0
        Dim aux As Double = 0

        Dim totalmultas As Integer = 0
        Dim totalreceitasmultas As Double = 0
        Dim totalreceitas As Double = 0


        'CONTADOR PARA DOWNLOAD EXCEL
        For Each drDesconto As DataRow In dtDescontos.Rows
            ' Sums only the escalão rows here. The other-user rows are appended to dtDescontos
            ' after this loop and added to the totals there, so running this loop later would
            ' count them twice. Missing values count as 0.
            ntotalrefeicoes += drDesconto.Try(Of Integer)("Refeicoes", 0)
            aux += (drDesconto.Try(Of Integer)("Refeicoes", 0) * drDesconto.Try(Of Double)("Preco", 0))

        Next

        If dict_tipossenhas_senhas.Keys.Count > 0 Then
            For Each tipo As String In dict_tipossenhas_senhas.Keys
                ' Groups with zero meals get no row and add nothing to the totals.
                If CInt(dict_tipossenhas_senhas(tipo)(1)) <> 0 Then
                    Dim s As String = tipo
                    If s.Contains("POPH") Then
                        ' Keys containing POPH are shown with the school-year label from
                        ' GetConversionTipoEscalaoPOPH.
                        s = New EscaloesService().GetConversionTipoEscalaoPOPH(anolectivo, s)
                    End If
                    dtDescontos.Rows.Add(s, CInt(dict_tipossenhas_senhas(tipo)(1)), dict_tipossenhas_senhas(tipo)(0))

                    ntotalrefeicoes += CInt(dict_tipossenhas_senhas(tipo)(1))
                    aux += (dict_tipossenhas_senhas(tipo)(1) * dict_tipossenhas_senhas(tipo)(0))
                End If
            Next
        End If

        ' For example, lmultas = {3, 1.5, 2, 2.0} gives totalmultas 5 and totalreceitasmultas
        ' 3×1.5 + 2×2.0 = 8.5.
        totalmultas = CInt(lmultas(0) + lmultas(2))
        totalreceitasmultas = (lmultas(0) * lmultas(1) + lmultas(2) * lmultas(3))
        totalreceitas = aux + totalreceitasmultas
        ' receitastotal is aux passed through Arredonda with 2 decimals, but receitassomadas adds
        ' the fines to aux as it stands, so the two figures can differ in the last decimals.
        dtTotais.Rows.Add(ntotalrefeicoes, GLOBAL_.UtilService.Arredonda(aux, 2), totalmultas, totalreceitasmultas, totalreceitas)

        Return {dtRetorno, dtDescontos, dtTotais, dtMultas}.ToList
    End Function

#End Region

End Class
End Namespace
