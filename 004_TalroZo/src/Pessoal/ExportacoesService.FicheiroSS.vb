' Builds fixed-width social security export text from per-beneficiary payroll lines.
' CriaFicheiroExportacaoSS produces a single builder. It writes one R0 header line, then, for each
' contribution rate in ListaTaxas, an R1 line, one R2 line per matching beneficiary and an R3
' totals line. CriaFicheiroExportacaoSS_APartirJulho2016 first splits the lines into normal,
' retroactive and, from 2018, fixed-discount sets. It has GeraLinhasFicheiroSS render the per-rate
' blocks for each set and returns one builder per output file, keyed by year-month, each starting
' with the same R0 line. Both methods rely on UtilService helpers to pad numbers and text to fixed
' column widths.
Imports MilaLia.Reporting.Documentos
Imports MilaLia.Reporting
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal
Imports MilaLia.Core.Web

Imports System.Linq.Expressions

Namespace Pessoal
Partial Public Class ExportacoesService
    ''' <summary>
    ''' Walks FicheiroSSValores once per rate in ListaTaxas, so a beneficiary appears in the block
    ''' whose rate equals its rounded employer-plus-employee percentage. FonteFinanc chooses which
    ''' remuneration column is used and whether lines from other funding sources are skipped.
    ''' </summary>
    Public Function CriaFicheiroExportacaoSS(AnoVencimento As Integer, MesVencimento As Integer, AnoMes As String, _
                                             CodigoSS As String, NumeroSS As String, DescricaoSS As String, _
                                             NIFEscola As String, FonteFinanc As Integer, _
                                             ListaTaxas As List(Of Double), FicheiroSSValores As List(Of DTOLinhaFicheiroSS)) As Text.StringBuilder
        Dim Linha As String = ""
        Dim FicheiroTexto As New System.Text.StringBuilder

        ' The same separator is used to format amounts and to split day counts and rates into
        ' integer and decimal parts, so both rely on it matching how the numbers turn into text.
        Dim defaultSeparator As String = UtilService.DaCaracterSeparadorDecimal()

        ' Primeira linha
        Linha = "R0RC4008  01" + UtilService.ColocaValoresParaPreencheString_Direita("", 106, " ")
        ' The R0 line is written before any check on the data, so the result holds this line even
        ' when no rate has any matching beneficiary.
        FicheiroTexto.AppendLine(Linha)

        ' Employer number and institution code are left-padded with zeros to 11 and 4 columns and
        ' repeated at the start of every R1, R2 and R3 line.
        Dim NrSS As String = UtilService.ColocaValoresParaPreencheString_Esquerda(NumeroSS, 11, "0")
        Dim StringCodigoCaixaPrevidencia As String = UtilService.ColocaValoresParaPreencheString_Esquerda(CodigoSS, 4, "0")

        For i = 0 To ListaTaxas.Count - 1

            ' Count, total and header flag are reset for each rate, because each rate forms its
            ' own R1/R2/R3 group.
            Dim Contador As Integer = 0
            Dim TotalRemuneracao As Double = 0

            Dim JaInseriHeader As Boolean = False

            For Each Item As DTOLinhaFicheiroSS In FicheiroSSValores

                Dim Remuneracao As Double = 0
                ' Rounding the sum to two decimals lets it compare equal to the listed rate. For
                ' example, 23.75 + 11 gives 34.75 and matches a ListaTaxas entry of 34.75.
                Dim TaxaPercentagem As Double = UtilService.Arredonda(Item.Taxa_Entidade + Item.Taxa_Funcionario, 2)


                ' The case values are computed at run time and the first one equal to FonteFinanc
                ' wins. For the three named sources, a line whose Fonte_Financiamento text does
                ' not contain that code (case-insensitive substring) is skipped. Any other
                ' FonteFinanc keeps every line and uses Remuneracao_Final.
                Select Case FonteFinanc
                    Case FFService.GetFF_111(AnoVencimento, "")
                        If InStr(Item.Fonte_Financiamento, CStr(FFService.GetFF_111(AnoVencimento, "")), CompareMethod.Text) = 0 Then Continue For
                        Remuneracao = Item.Remuneracao_111
                    Case FFService.GetFF_123(AnoVencimento, MesVencimento, "")
                        If InStr(Item.Fonte_Financiamento, CStr(FFService.GetFF_123(AnoVencimento, MesVencimento, "")), CompareMethod.Text) = 0 Then Continue For
                        Remuneracao = Item.Remuneracao_123
                    Case UtilVencimentosService.GetFF242(AnoVencimento)
                        If InStr(Item.Fonte_Financiamento, CStr(UtilVencimentosService.GetFF242(AnoVencimento)), CompareMethod.Text) = 0 Then Continue For
                        Remuneracao = Item.Remuneracao_242
                    Case Else
                        Remuneracao = Item.Remuneracao_Final
                End Select


                ' Segunda Linha (Registo de Beneficiário)
                If TaxaPercentagem <> ListaTaxas(i) Then Continue For

                ' The R1 header is written only once a beneficiary actually matches this rate, so
                ' a rate with no lines leaves no trace in the file.
                If JaInseriHeader = False Then
                    Linha = "R1" + NrSS + StringCodigoCaixaPrevidencia + UtilService.ColocaValoresParaPreencheString_Esquerda(NIFEscola, 9, "0") + UtilService.ColocaValoresParaPreencheString_Direita(DescricaoSS, 66, " ") + AnoMes + UtilService.ColocaValoresParaPreencheString_Direita("", 20, " ")
                    FicheiroTexto.AppendLine(Linha)
                End If

                JaInseriHeader = True
                Dim DataNascimento As String = ""
                Dim Data As DateTime = UtilService.CDateMinha(Item.Data_Nascimento)
                ' Builds yyyyMMdd with zero-padded month and day, e.g. 7 March 1980 becomes
                ' "19800307".
                DataNascimento = Data.Year & If(Data.Month < 10, "0", "") & Data.Month & If(Data.Day < 10, "0", "") & Data.Day


                Contador += 1

                ' Lines marked "-" are subtracted, so the group total is a signed net amount that
                ' can end up negative.
                TotalRemuneracao = TotalRemuneracao + If(Item.Sinal_Remuneracao = "-", -1 * Remuneracao, Remuneracao)

                ' Both '.' and ',' are stripped so the amount is written as digits only. For
                ' example, a formatted "1234,50" becomes "123450" and is then padded to
                ' "000123450".
                Dim RemuneracaoString As String = Replace(Replace(UtilService.ColocaZerosNasCasasDecimais(Remuneracao, defaultSeparator), ",", ""), ".", "")
                ' Inserir ou 0 ou 9 à esquerda
                RemuneracaoString = UtilService.ColocaValoresParaPreencheString_Esquerda(RemuneracaoString, 9, "0")
                Dim NumeroDiasString As String = ""

                ' Encodes days as three digits with one implied decimal place. With "," as
                ' separator, 15,5 becomes "15"+"5" = "155". Whole numbers take an appended "0",
                ' e.g. 30 gives "300" and 7 gives "070". Only the first decimal digit is kept.
                If InStr(CStr(Item.Numero_Dias), defaultSeparator, CompareMethod.Text) > 0 Then

                    Dim arrayNumeroDias() As String = Split(Item.Numero_Dias, defaultSeparator)

                    If arrayNumeroDias.Length = 1 Then
                        NumeroDiasString = UtilService.ColocaValoresParaPreencheString_Esquerda(arrayNumeroDias(0) + "0", 3, "0")
                    Else
                        NumeroDiasString = UtilService.ColocaValoresParaPreencheString_Esquerda(arrayNumeroDias(0) + Mid(arrayNumeroDias(1), 1, 1), 3, "0")
                    End If

                Else
                    NumeroDiasString = UtilService.ColocaValoresParaPreencheString_Esquerda(Item.Numero_Dias & "0", 3, "0")
                End If

                ' Trimming before padding keeps stray spaces from shifting the 11-column field.
                Dim NuSS As String = UtilService.ColocaValoresParaPreencheString_Esquerda(Trim(Item.Numero_SS), 11, "0")
                ' Accents are removed before the name is right-padded to 60 columns, so the record
                ' holds plain characters.
                Dim NomeBenef As String = UtilService.TiraAcentos(Item.Nome_Beneficiario)
                NomeBenef = UtilService.ColocaValoresParaPreencheString_Direita(NomeBenef, 60, " ")

                ' The sign is written as a separate character ("0" for "+", otherwise "-") before
                ' and after the unsigned amount, instead of inside the digits.
                Linha = "R2" + NrSS + StringCodigoCaixaPrevidencia + NuSS + NomeBenef + DataNascimento + Item.AnoMes_Referencia + NumeroDiasString + _
                                        If(Item.Sinal_Remuneracao = "+", "0", "-") + " " + Item.Sigla_NaturezaRemun + Replace(RemuneracaoString, ".", "") + If(Item.Sinal_Remuneracao = "+", "0", "-")
                FicheiroTexto.AppendLine(Linha)

            Next

            ' A rate with no matching beneficiaries gets no R3 line, which matches the missing R1
            ' above.
            If Contador = 0 Then
                ' Quando não existem registos, não imprime a taxa no ficheiro
                Continue For
            Else

                ' Terceira Linha (Registo de conta da empresa)
                Dim defaultTaxa As String = ListaTaxas(i)

                ' Normalises the rate to exactly two decimals before the separator is removed.
                ' With ",", 11 becomes "1100", 23,5 becomes "23,50" then "2350", and 34,75 becomes
                ' "3475", all left-padded to 4 digits.
                Dim TaxaArray() As String = Split(defaultTaxa, defaultSeparator)
                If TaxaArray.Length = 1 Then
                    defaultTaxa = defaultTaxa + "00"
                Else
                    If Len(TaxaArray(1)) = 1 Then
                        defaultTaxa = defaultTaxa + "0"
                    End If
                End If

                defaultTaxa = UtilService.ColocaValoresParaPreencheString_Esquerda(Replace(defaultTaxa, defaultSeparator, ""), 4, "0")

                ' Novo cálculo da taxa (requerido em ud 2013.22)
                Dim ValorTaxaEntidade As Double = UtilService.Arredonda((TotalRemuneracao * (ListaTaxas(i) / 100)) + 0.0000000000001, 2)

                ' The minus sign is stripped here because R3 carries the sign of the total and of
                ' the employer value as their own trailing characters.
                Dim TotalRemuneracaoString As String = Replace(Replace(Replace(UtilService.ColocaZerosNasCasasDecimais(UtilService.Arredonda(TotalRemuneracao, 2), defaultSeparator), ".", ""), ",", ""), "-", "")
                ' Inserir ou 0 ou 9 à esquerda
                TotalRemuneracaoString = UtilService.ColocaValoresParaPreencheString_Esquerda(TotalRemuneracaoString, 14, "0")
                ' Worked example: a total of 1000 at rate 34.75 gives 347.5, formatted "347,50",
                ' written "34750" and padded to 12 digits.
                Dim ValorTaxaEntidadeString As String = Replace(Replace(Replace(UtilService.ColocaZerosNasCasasDecimais(ValorTaxaEntidade, defaultSeparator), ".", ""), ",", ""), "-", "")
                ' Inserir ou 0 ou 9 à esquerda
                ValorTaxaEntidadeString = UtilService.ColocaValoresParaPreencheString_Esquerda(ValorTaxaEntidadeString, 12, "0")

                ' R3 holds the fixed eleven-nine field, the net total, the contribution value, the
                ' four-digit rate and the six-digit count of R2 lines in this group, padded to the
                ' record width.
                Linha = "R3" + NrSS + StringCodigoCaixaPrevidencia + "99999999999" + TotalRemuneracaoString + If(TotalRemuneracao < 0, "-", "0") + ValorTaxaEntidadeString + If(ValorTaxaEntidade < 0, "-", "0") + defaultTaxa + UtilService.ColocaValoresParaPreencheString_Esquerda(CStr(Contador), 6, "0") + _
                                                    UtilService.ColocaValoresParaPreencheString_Direita("", 52, " ")
                FicheiroTexto.AppendLine(Linha)


            End If
        Next

        ' The caller gets the single builder with every rate group appended in ListaTaxas order.
        Return FicheiroTexto

    End Function

    'novo ficheiro ss a partir de julho de 2016
    Public Function CriaFicheiroExportacaoSS_APartirJulho2016(AnoMes As String, _
                                             CodigoSS As String, NumeroSS As String, DescricaoSS As String, _
                                             NIFEscola As String, FonteFinanc As Integer, _
                                             ListaTaxas As List(Of Double), FicheiroSSValores As List(Of DTOLinhaFicheiroSS)) As Dictionary(Of String, Text.StringBuilder)
        ' Each key names one output file (a year-month, suffixed with the rate when only one rate
        ' is given). Each value is that file's complete text, including the R0 line.
        Dim FicheiroTexto As New Dictionary(Of String, System.Text.StringBuilder)
        Dim defaultSeparator As String = UtilService.DaCaracterSeparadorDecimal()

        Dim NrSS As String = UtilService.ColocaValoresParaPreencheString_Esquerda(NumeroSS, 11, "0")
        Dim StringCodigoCaixaPrevidencia As String = UtilService.ColocaValoresParaPreencheString_Esquerda(CodigoSS, 4, "0")

        'separar por numero de recibo e abrangencias:
        'este ano e normal
        'este ano e retroativo, mas dentro das abrangencias de cada mes
        'o que nao entrar nas duas cima vai retroativo
        'separar por numeros de recibo e qual o mes da abrangencia (estas situações só o de origem meses anteriores
        'devido a novas abrangencias, entrara aqui senao para de ir para o mes retroativo)
        'fundo dos 4 desconto fixos obrigatorio aqueles que estao dentro das duas ultimas abrangencias e com numeros de recibo
        'acertar com o que vem na linha tambem
        Dim listaporrecibo As New List(Of DTOLinhaFicheiroSS)

        ' AnoMes must start with four year digits and two month digits; CInt fails on anything
        ' else.
        Dim anointeiro As Integer = CInt(Mid(AnoMes, 1, 4))
        Dim mesinteiro As Integer = CInt(Mid(AnoMes, 5, 2))

        Dim AnoMesAnterior As String = ""

        ' January wraps to December of the previous year, e.g. "201601" gives "201512", while
        ' "201607" gives "201606" with the zero restored.
        If mesinteiro = 1 Then
            AnoMesAnterior = anointeiro - 1 & "12"
        Else
            AnoMesAnterior = anointeiro & If(mesinteiro - 1 < 10, "0", "") & mesinteiro - 1
        End If

        ' The current and previous month form the window in which lines count as normal; coverage
        ' outside it is treated as retroactive.
        Dim abrangencias As List(Of String) = New String() {AnoMes, AnoMesAnterior}.ToList()
        Dim numerosrecibos As List(Of String) = New String() {"6", "B", "C", "O"}.ToList() 'vencimentos "6", "B", "C" e "O"

        ' Propriedades extraídas para unificar a interpretação e tratamento do ficheiro entre todos os locais de geração do SS no Galmelio
        Dim LinhasFicheiroNormalSS = FicheiroSSValores.Where(Function(x) x.FaltaAbranger = False AndAlso x.Sucesso = False AndAlso x.AbrangenciaFecho = True AndAlso abrangencias.Contains(x.AnoMes_Abrangencia) AndAlso numerosrecibos.Contains(x.Numero_Recibo)).ToList()
        ' Unlike the normal set, the retroactive set does not filter by receipt number. Lines
        ' inside the two-month window whose receipt is not one of the four listed fall into
        ' neither set.
        Dim LinhasFicheiroRetroativoMensal = FicheiroSSValores.Where(Function(x) x.FaltaAbranger = False AndAlso x.Sucesso = False AndAlso x.AbrangenciaFecho = True AndAlso (x.AnoMes_Abrangencia <> AnoMes AndAlso x.AnoMes_Abrangencia <> AnoMesAnterior)).ToList()
        Dim LinhasFicheiroSSDescFixos As New List(Of DTOLinhaFicheiroSS)

        ' From 2018, cooperating-coverage deduction lines whose employee rate is one of the four
        ' configured percentages are candidates for a separate fixed-discount file.
        If anointeiro >= 2018 Then
            'separar fundo pelos 4 desconto fixos
            For Each itemh In FicheiroSSValores.Where(Function(x) x.FaltaAbranger = False AndAlso x.Sucesso = False AndAlso x.AbrangenciaFecho = True AndAlso x.AbrangenciaCooperante = True AndAlso abrangencias.Contains(x.AnoMes_Abrangencia) AndAlso x.TR_TP_Sigla = "D" AndAlso New String() {
                                                                                                  TextosJAVASCRIPT.PercSegurancaSocialEstado.DoubleParaPercentString(),
                                                                                                  TextosJAVASCRIPT.PercSegurancaSocialRegimeGeralTrabalhadoresEstado.DoubleParaPercentString(),
                                                                                                  TextosJAVASCRIPT.PercSegurancaSocialCGA.DoubleParaPercentString(),
                                                                                                  TextosJAVASCRIPT.PercSegurancaSocialRegimeGeralTrabalhadores.DoubleParaPercentString()
                                                                                              }.Contains(x.Taxa_Funcionario))
                Dim idPessoal = itemh.FK_Pessoal

                ' A person's lines are moved only when that person has exactly one "D" line. Then
                ' that line and every line of the person are collected, so the matched line is
                ' added twice.
                If FicheiroSSValores.Where(Function(x) x.FK_Pessoal = idPessoal AndAlso x.TR_TP_Sigla = "D").Count() = 1 Then
                    LinhasFicheiroSSDescFixos.Add(itemh)

                    Dim linhasPessoal = FicheiroSSValores.Where(Function(x) x.FK_Pessoal = idPessoal)
                    If linhasPessoal IsNot Nothing AndAlso linhasPessoal.Count() > 0 Then
                        LinhasFicheiroSSDescFixos.AddRange(linhasPessoal)
                    End If
                End If
            Next

            ' Removal from the normal set works by primary key, so the duplicates collected above
            ' do not matter here. The retroactive set is left unchanged.
            Dim listaIdsDescFixos As List(Of Integer) = LinhasFicheiroSSDescFixos.Select(Function(x) x.PK_LinhaFicheiroSS).Distinct().ToList()

            LinhasFicheiroNormalSS.RemoveAll(Function(x) listaIdsDescFixos.Contains(x.PK_LinhaFicheiroSS))

        End If


        'bloco para gerar se colocar primeira linha em todos dentro dos dicionarios no final (mutável)
        Dim PrimeiraLinha As String = "R0RC4008  01" + UtilService.ColocaValoresParaPreencheString_Direita("", 106, " ") & vbCrLf

        'meses a mes
        If ListaTaxas.Count > 1 Then
            'gera para todos os meses
            Dim stringbuilderMes As System.Text.StringBuilder = Nothing

            ' With more than one rate, every rate's block for a month goes into one builder,
            ' giving one file per month that holds all rates.
            For i = 0 To ListaTaxas.Count - 1
                If LinhasFicheiroNormalSS IsNot Nothing AndAlso LinhasFicheiroNormalSS.Count > 0 Then
                    Dim LinhasFicheiroNormalSS_String As System.Text.StringBuilder = GeraLinhasFicheiroSS(anointeiro, mesinteiro, LinhasFicheiroNormalSS, FonteFinanc, ListaTaxas(i), NrSS, StringCodigoCaixaPrevidencia, NIFEscola, DescricaoSS, AnoMes, defaultSeparator)
                    If LinhasFicheiroNormalSS_String IsNot Nothing Then
                        If stringbuilderMes Is Nothing Then
                            ' The first non-null builder returned is kept and the later ones are
                            ' appended to it, so the R0 line is inserted only once per file.
                            stringbuilderMes = LinhasFicheiroNormalSS_String
                        Else
                            stringbuilderMes.Append(LinhasFicheiroNormalSS_String)
                        End If
                    End If
                End If
            Next

            If stringbuilderMes IsNot Nothing Then
                ' Insert changes the builder in place and returns it, so the dictionary holds the
                ' same object that collected the blocks.
                FicheiroTexto.Add(AnoMes, stringbuilderMes.Insert(0, PrimeiraLinha))
            End If

            If LinhasFicheiroRetroativoMensal IsNot Nothing AndAlso LinhasFicheiroRetroativoMensal.Count > 0 Then

                ' One retroactive file is made per distinct reference month, in ascending string
                ' order. That month is passed where the normal file passes AnoMes.
                For Each item In LinhasFicheiroRetroativoMensal.Distinct(Function(x) x.AnoMes_Referencia).ToList().OrderBy(Function(x) x)
                    stringbuilderMes = Nothing

                    For i1 = 0 To ListaTaxas.Count - 1
                        ' The per-month filter is rebuilt for each rate and gives the same list
                        ' every time; only the rate passed to GeraLinhasFicheiroSS changes.
                        Dim LinhasFicheiroRetroativoMensalAno = LinhasFicheiroRetroativoMensal.Where(Function(x) x.AnoMes_Referencia = item).ToList()

                        Dim LinhasFicheiroRetroativoMensalAno_String As System.Text.StringBuilder = GeraLinhasFicheiroSS(anointeiro, mesinteiro, LinhasFicheiroRetroativoMensalAno, FonteFinanc, ListaTaxas(i1), NrSS, StringCodigoCaixaPrevidencia, NIFEscola, DescricaoSS, item, defaultSeparator)
                        If LinhasFicheiroRetroativoMensalAno_String IsNot Nothing Then
                            If stringbuilderMes Is Nothing Then
                                stringbuilderMes = LinhasFicheiroRetroativoMensalAno_String
                            Else
                                stringbuilderMes.Append(LinhasFicheiroRetroativoMensalAno_String)
                            End If
                        End If
                    Next

                    If stringbuilderMes IsNot Nothing Then
                        FicheiroTexto.Add(item, stringbuilderMes.Insert(0, PrimeiraLinha))
                    End If
                Next
            End If

            If LinhasFicheiroSSDescFixos IsNot Nothing AndAlso LinhasFicheiroSSDescFixos.Count > 0 Then
                ' The fixed-discount file is keyed and generated with the previous month, not the
                ' current one.
                Dim AbrangenciaFicheiroMensal As String = AnoMesAnterior
                stringbuilderMes = Nothing

                For i2 = 0 To ListaTaxas.Count - 1
                    Dim LinhasFicheiroSSDescFixos_String As System.Text.StringBuilder = GeraLinhasFicheiroSS(anointeiro, mesinteiro, LinhasFicheiroSSDescFixos, FonteFinanc, ListaTaxas(i2), NrSS, StringCodigoCaixaPrevidencia, NIFEscola, DescricaoSS, AbrangenciaFicheiroMensal, defaultSeparator)
                    If LinhasFicheiroSSDescFixos_String IsNot Nothing Then
                        If stringbuilderMes Is Nothing Then
                            stringbuilderMes = LinhasFicheiroSSDescFixos_String
                        Else
                            stringbuilderMes.Append(LinhasFicheiroSSDescFixos_String)
                        End If
                    End If
                Next

                If stringbuilderMes IsNot Nothing Then
                    FicheiroTexto.Add(AbrangenciaFicheiroMensal, stringbuilderMes.Insert(0, PrimeiraLinha))
                End If
            End If

        Else
            'singular, so gera para a abrangencia escolhida
            For i = 0 To ListaTaxas.Count - 1
                Dim stringbuilderMes As System.Text.StringBuilder = Nothing
                ' Converting the rate to text and stripping both separators gives the key suffix,
                ' e.g. 34.75 becomes "3475" and the normal file's key becomes AnoMes & "##3475".
                Dim taxaFormatadaSeparator_ = Replace(Replace(ListaTaxas(i), ",", ""), ".", "")

                If LinhasFicheiroNormalSS IsNot Nothing AndAlso LinhasFicheiroNormalSS.Count > 0 Then
                    ' With a single rate there is no appending, so each set yields at most one
                    ' block and one dictionary entry per month.
                    stringbuilderMes = GeraLinhasFicheiroSS(anointeiro, mesinteiro, LinhasFicheiroNormalSS, FonteFinanc, ListaTaxas(i), NrSS, StringCodigoCaixaPrevidencia, NIFEscola, DescricaoSS, AnoMes, defaultSeparator)
                End If

                If stringbuilderMes IsNot Nothing Then
                    FicheiroTexto.Add(AnoMes & "##" & taxaFormatadaSeparator_, stringbuilderMes.Insert(0, PrimeiraLinha))
                End If
                ' Cleared so that a block from the normal set cannot be added again under a
                ' retroactive or fixed-discount key.
                stringbuilderMes = Nothing

                If LinhasFicheiroRetroativoMensal IsNot Nothing AndAlso LinhasFicheiroRetroativoMensal.Count > 0 Then

                    For Each item In LinhasFicheiroRetroativoMensal.Distinct(Function(x) x.AnoMes_Referencia).ToList().OrderBy(Function(x) x)
                        ' Each distinct reference month gets its own entry, keyed by that month
                        ' plus the rate suffix.
                        stringbuilderMes = GeraLinhasFicheiroSS(anointeiro, mesinteiro, LinhasFicheiroRetroativoMensal.Where(Function(x) x.AnoMes_Referencia = item).ToList(), FonteFinanc, ListaTaxas(i), NrSS, StringCodigoCaixaPrevidencia, NIFEscola, DescricaoSS, item, defaultSeparator)

                        If stringbuilderMes IsNot Nothing Then
                            FicheiroTexto.Add(item & "##" & taxaFormatadaSeparator_, stringbuilderMes.Insert(0, PrimeiraLinha))
                        End If
                    Next
                End If

                stringbuilderMes = Nothing

                If LinhasFicheiroSSDescFixos IsNot Nothing AndAlso LinhasFicheiroSSDescFixos.Count > 0 Then
                    Dim AbrangenciaFicheiroMensal As String = AnoMesAnterior

                    stringbuilderMes = GeraLinhasFicheiroSS(anointeiro, mesinteiro, LinhasFicheiroSSDescFixos, FonteFinanc, ListaTaxas(i), NrSS, StringCodigoCaixaPrevidencia, NIFEscola, DescricaoSS, AbrangenciaFicheiroMensal, defaultSeparator)

                    If stringbuilderMes IsNot Nothing Then
                        ' The previous-month key carries the rate suffix here, so it differs from
                        ' the normal file's key.
                        FicheiroTexto.Add(AbrangenciaFicheiroMensal & "##" & taxaFormatadaSeparator_, stringbuilderMes.Insert(0, PrimeiraLinha))
                    End If
                End If

            Next

        End If

        ' Only builders that GeraLinhasFicheiroSS actually returned are added, so sets with no
        ' output produce no entry and the dictionary can be empty.
        Return FicheiroTexto
    End Function

End Class
End Namespace
