Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports System.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal

''' <summary>
''' Builds the yearly IRS declaration file in a layout per year. It also lists staff and stores
''' which of them are flagged for the IGEFE export.
''' </summary>
Public Class ExportacoesService_V2

#Region "IGEFE"

    ''' <summary>
    ''' Builds the annual declaration as fixed-width records of 172 characters each, in the order
    ''' 001, 002, 003, 004, 005, J01, one J02 per entry of FicheiroIRSValores, J99, 006, 999. An
    ''' empty list still yields every header and total record, with zero amounts and no J02. Years
    ''' from 2022 are handed on to the later builders.
    ''' </summary>
    Public Function CriaFicheiroExportacaoIRS_2020(IDEscola As Integer, Ano As Integer,
                                   CodigoIRS As String, NIFEscola As String,
                                   FicheiroIRSValores As List(Of DTOLinhaFicheiroIRS)) As System.Text.StringBuilder


        ' Calls for 2022 onwards go to the 2022 builder, which passes 2023 onwards to the 2023
        ' builder. Calling this entry point therefore gives the layout of the requested year.
        If Ano >= 2022 Then
            ' Ano 2025 shows the full path. This builder sees 2025 ≥ 2022 and calls the 2022
            ' builder. That one sees 2025 ≥ 2023 and calls the 2023 builder. The StringBuilder
            ' made there comes back unchanged through both returns. No line below runs for such a
            ' call, so the school row is loaded only once, by the builder that actually writes the
            ' file.
            Return CriaFicheiroExportacaoIRS_2022(IDEscola, Ano, CodigoIRS, NIFEscola, FicheiroIRSValores)
        End If

        ' One string is reused for every record. Each assignment replaces the previous text, so a
        ' record reaches the file only through the AppendLine that follows it.
        Dim LinhaFicheiro As String = ""
        ' Holds the whole file. Each record is added with AppendLine, so every record, including
        ' 999, ends with the environment's line terminator. The caller receives the builder itself
        ' rather than a string.
        Dim Texto As New System.Text.StringBuilder

        ' Passed to the formatting of every amount. The "," and "." removal after each call makes
        ' the written digits the same under either separator.
        Dim CaracterSeparadorDecimal = UtilService.DaCaracterSeparadorDecimal

        'Somatorio das Rubricas Base - que servem para totais verificacao
        Dim SomatorioBaseA As Double = 0
        ' Each base is a Double that only the first pass adds to. The J99 record adds all eight
        ' again for its first total, so a change to how a base is filled also changes J99.
        Dim SomatorioBaseB As Double = 0
        Dim SomatorioBaseC As Double = 0
        Dim SomatorioBaseD As Double = 0
        Dim SomatorioBaseE As Double = 0
        Dim SomatorioBaseF As Double = 0
        Dim SomatorioBaseG As Double = 0
        Dim SomatorioBaseH As Double = 0
        ' Counts the J02 records and rises only inside the second loop. With an empty list it
        ' stays 0, so J99 writes 0000000, 006 writes 000000005 and 999 writes 000000007.
        Dim TotalLinhas As Integer = 0

        ' These six totals are filled only in the second pass and are read only by J99. Unlike the
        ' bases, they take in every line whatever its Tipo_Rendimento.
        Dim TotalValoresAnosAnteriores As Double = 0
        Dim TotalRendimentos_Ano As Double = 0
        Dim TotalRetencao_Ano As Double = 0
        Dim TotalContribuicao_Final As Double = 0
        Dim TotalQuotizacao_Sindicatos As Double = 0
        Dim TotalDesconto_IRSSuplementar As Double = 0

        '001
        Dim DataExportacao As String = System.DateTime.Now.Year & IIf(System.DateTime.Now.Month < 10, "0", "") & System.DateTime.Now.Month & IIf(System.DateTime.Now.Day < 10, "0", "") & System.DateTime.Now.Day
        '002
        Dim DadosRendDeCategorias_Ano1 As String = Ano & "0101"
        ' With the line above, this writes the year followed by 0101 and the year followed by
        ' 1231. Each is eight characters for a four-digit Ano, and 002 writes them side by side.
        Dim DadosRendDeCategorias_Ano2 As String = Ano & "1231"
        '003
        Dim Campo_3_Cod_IRS As String = ColocaValoresParaPreencheString_Esquerda(CodigoIRS, 4, "0")
        ' The school NIF is padded on the left with zeros to 9, so a 7-digit value gains two
        ' leading zeros. This one string is written in both 002 and J01, so those records always
        ' agree on it.
        Dim Campo_3_NIF As String = ColocaValoresParaPreencheString_Esquerda(NIFEscola, 9, "0")
        Dim Campo_3_Ano_Fiscal As String = Ano  '2014
        ' Nine fixed zeros that 003 writes straight after the representative NIF. Nothing in this
        ' method changes the value.
        Dim Campo_3_Ano_Civil As String = "000000000"
        Dim Campo_3_NIF_Representante_Legal As String = ""
        ' The two spaces count as two of the 62 characters that come before the 110-space pad in
        ' 003.
        Dim Campo_3_Nome_Declarante As String = "  " 'Não Preenchiddo, Deixar Espaço
        ' Eight fixed zeros. No date taken from the input or from the clock reaches this field of
        ' 003.
        Dim Campo_3_Data_Assinatura As String = "00000000"

        ' Loads the school row by IDEscola through the data layer. NIFRepresentanteLegal is the
        ' only property read from it.
        Dim Escola As New InovarDal.DALPESSOAL.Escola(IDEscola)
        ' The representative's NIF is written only when the school row holds a value for it.
        If Escola.NIFRepresentanteLegal IsNot DBNull.Value Then
            ' Padded on the left with zeros to 9, the same way as the school NIF, before it is
            ' placed into 003.
            Campo_3_NIF_Representante_Legal = ColocaValoresParaPreencheString_Esquerda(Escola.NIFRepresentanteLegal, 9, "0")
        End If


        '001
        LinhaFicheiro = "001ASCII12" & DataExportacao & ColocaValoresParaPreencheString_Direita("", 154, " ")
        ' 001 is "001ASCII12" (10 characters), the 8-digit export date built from DateTime.Now and
        ' 154 spaces, 172 in all. The 2022 and 2023 builders change only the version tag in this
        ' record.
        Texto.AppendLine(LinhaFicheiro)

        '002
        LinhaFicheiro = "002DANUAL" & Campo_3_NIF & DadosRendDeCategorias_Ano1 & DadosRendDeCategorias_Ano2 & Ano & "EUR" & ColocaValoresParaPreencheString_Direita("", 131, " ")
        ' 002 is 9 + 9 + 8 + 8 + 4 + 3 = 41 characters of data followed by 131 spaces, 172 in all.
        ' The currency text EUR is fixed.
        Texto.AppendLine(LinhaFicheiro)

        '003
        LinhaFicheiro = "003" & Campo_3_Cod_IRS & "000000000000000001000000000" & Campo_3_NIF_Representante_Legal & Campo_3_Ano_Civil & Campo_3_Nome_Declarante & Campo_3_Data_Assinatura & ColocaValoresParaPreencheString_Direita("", 110, " ")
        ' 003 is 3 + 4 + a 27-character literal + 9 + 9 + 2 + 8 = 62 characters, plus 110 spaces.
        ' The literal is written exactly as typed and takes no input.
        Texto.AppendLine(LinhaFicheiro)

        '004
        LinhaFicheiro = "0040000000001000000" & ColocaValoresParaPreencheString_Direita("", 153, " ")
        ' 004 is a fixed 19-character string plus 153 spaces. No parameter or row value reaches
        ' it.
        Texto.AppendLine(LinhaFicheiro)

        '005
        LinhaFicheiro = "005001" & ColocaValoresParaPreencheString_Direita("", 166, " ")
        ' 005 is the fixed text 005001 (6 characters) plus 166 spaces.
        Texto.AppendLine(LinhaFicheiro)

        ' This is the first pass. J01 precedes the J02 records in the file, so the per-type totals
        ' must be summed over the whole list before any J02 line is written.
        For Each linha In FicheiroIRSValores
            ' Matching is on the exact stored code, and the Base letters do not follow the codes:
            ' "E" feeds Base C, "EE" Base D, "F" Base E, "G" Base F and "H" Base G. A line with
            ' any other code adds nothing to the J01 bases but still gets a J02 record and still
            ' counts in the J99 totals.
            Select Case linha.Tipo_Rendimento
                Case "A"
                    ' Only Retencao_Ano feeds bases A to G. Rendimentos_Ano, Contribuicao_Final
                    ' and Quotizacao_Sindicatos never reach J01 and appear only in J02 and J99.
                    SomatorioBaseA += linha.Retencao_Ano
                Case "B"
                    SomatorioBaseB += linha.Retencao_Ano
                Case "E"
                    SomatorioBaseC += linha.Retencao_Ano
                Case "EE"
                    ' "EE" is compared as a whole string, so it never falls into the "E" case.
                    ' Under VB's default binary comparison a lowercase code such as "a" matches no
                    ' case and adds nothing to a base.
                    SomatorioBaseD += linha.Retencao_Ano
                Case "F"
                    SomatorioBaseE += linha.Retencao_Ano
                Case "G"
                    SomatorioBaseF += linha.Retencao_Ano
                Case "H"
                    SomatorioBaseG += linha.Retencao_Ano
            End Select
            ' Base H sums Desconto_IRSSuplementar of every line whatever its type. It therefore
            ' also enters the J99 retention total built from the bases.
            SomatorioBaseH += linha.Desconto_IRSSuplementar
        Next

        '===================
        '=== Campo 3 J01 ==
        '===================
        '017 a 029
        Dim Campo_3_J01_Base_A As String = "0000000000000"
        ' A zero sum keeps the 13-zero default without being formatted. Otherwise both "," and "."
        ' are removed whichever separator the culture uses, so the digits carry an implied decimal
        ' point: formatted text "1234,50" becomes "123450" before padding to 13.
        If SomatorioBaseA <> 0 Then
            Campo_3_J01_Base_A = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseA, CaracterSeparadorDecimal), ",", ""), ".", "")
            ' Padding on the left to 13 turns the example "123450" into "0000000123450". The two
            ' Replace calls remove only "," and ".". Any other character the formatter returns,
            ' such as a minus sign on a negative sum, stays in the field.
            Campo_3_J01_Base_A = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_A, 13, "0")
        End If
        '030 a 042
        Dim Campo_3_J01_Base_B As String = "0000000000000"
        If SomatorioBaseB <> 0 Then
            ' Unlike the J99 totals, the base sums are formatted without Arredonda, so any
            ' rounding here is whatever ColocaZerosNasCasasDecimais does to the raw Double.
            Campo_3_J01_Base_B = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseB, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_B = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_B, 13, "0")
        End If
        '043 a 055
        Dim Campo_3_J01_Base_C As String = "0000000000000"
        If SomatorioBaseC <> 0 Then
            Campo_3_J01_Base_C = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseC, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_C = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_C, 13, "0")
        End If
        '056 a 068
        Dim Campo_3_J01_Base_D As String = "0000000000000"
        If SomatorioBaseD <> 0 Then
            Campo_3_J01_Base_D = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseD, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_D = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_D, 13, "0")
        End If
        '069 a 081
        Dim Campo_3_J01_Base_E As String = "0000000000000"
        If SomatorioBaseE <> 0 Then
            Campo_3_J01_Base_E = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseE, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_E = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_E, 13, "0")
        End If
        '082 a 094
        Dim Campo_3_J01_Base_F As String = "0000000000000"
        If SomatorioBaseF <> 0 Then
            Campo_3_J01_Base_F = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseF, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_F = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_F, 13, "0")
        End If
        '095 a 107
        Dim Campo_3_J01_Base_G As String = "0000000000000"
        If SomatorioBaseG <> 0 Then
            Campo_3_J01_Base_G = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseG, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_G = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_G, 13, "0")
        End If
        ' With 16 characters of header, seven bases of 13 and the 39 zeros in front of it, Base H
        ' fills positions 147 to 159 of J01.
        Dim Campo_3_J01_Base_H As String = "0000000000000"
        If SomatorioBaseH <> 0 Then
            ' Base H is the sum of Desconto_IRSSuplementar over the whole list. It is formatted
            ' exactly like the other bases, and a zero sum keeps the 13-zero default.
            Campo_3_J01_Base_H = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseH, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_H = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_H, 13, "0")
        End If

        ' The three non-resident amounts are always zero. They sit between Base G and Base H.
        Dim Campo_3_J01_NaoResidentes_ADH As String = "000000000000000000000000000000000000000" '39 Zeros, são 13 zeros repetidos 3 vezes

        '005
        LinhaFicheiro = "J01" & Campo_3_NIF & Ano & Campo_3_J01_Base_A & Campo_3_J01_Base_B & Campo_3_J01_Base_C & Campo_3_J01_Base_D & Campo_3_J01_Base_E & Campo_3_J01_Base_F & Campo_3_J01_Base_G & Campo_3_J01_NaoResidentes_ADH & Campo_3_J01_Base_H & ColocaValoresParaPreencheString_Direita("", 13, " ")
        ' J01 is 3 + 9 + 4 + 7 × 13 + 39 + 13 = 159 characters plus 13 spaces, 172 in all. Ano is
        ' written unpadded, so it must have four digits for the width to hold.
        Texto.AppendLine(LinhaFicheiro)

        ' This is the second pass. Its totals cover every line regardless of income type, so they
        ' need not match the J01 bases summed in the first pass.
        For Each linha In FicheiroIRSValores

            ' The totals are built up in list order as Doubles and rounded only when J99 formats
            ' them.
            TotalValoresAnosAnteriores += linha.AnosAnteriores_Valor
            TotalRendimentos_Ano += linha.Rendimentos_Ano
            TotalRetencao_Ano += linha.Retencao_Ano
            TotalContribuicao_Final += linha.Contribuicao_Final
            TotalQuotizacao_Sindicatos += linha.Quotizacao_Sindicatos
            TotalDesconto_IRSSuplementar += linha.Desconto_IRSSuplementar

            ' The count is incremented before it is formatted, so the first J02 carries sequence
            ' 0000001. Its final value is the J02 count used in J99, 006 and 999.
            TotalLinhas += 1

            '===================
            '=== Campo 3 J02 ==
            '===================
            Dim Campo_3_J02_Sequencial_Registo As String = ColocaValoresParaPreencheString_Esquerda(TotalLinhas, 7, "0")
            ' The beneficiary NIF is padded on the left with zeros to 9, like the school NIF, so a
            ' 7-digit value gains two leading zeros.
            Dim Campo_3_J02_NIF_Beneficiario As String = ColocaValoresParaPreencheString_Esquerda(linha.NIF_Funcionario, 9, "0")
            'valor dos anos anterior
            Dim Campo_3_J02_Valor_Anos_Anteriores As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.AnosAnteriores_Valor, CaracterSeparadorDecimal), ",", ""), ".", "")
            ' This amount is 14 wide, one more than the four 13-digit amounts later in the same
            ' record. A value of 1234,50 after separator removal becomes "00000000123450".
            Campo_3_J02_Valor_Anos_Anteriores = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Valor_Anos_Anteriores, 14, "0")
            Dim Campo_3_J02_Dedicao_Exclusiva As String = "00" 'Campo em Branco
            ' The number of years is padded on the left to 4, so 3 becomes "0003". A value of 0
            ' becomes "0000".
            Dim Campo_3_J02_Numero_Anos As String = ColocaValoresParaPreencheString_Esquerda(linha.AnosAnteriores_NumAnos, 4, "0")
            Dim Campo_3_J02_Rendimentos_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Rendimentos_Ano, CaracterSeparadorDecimal), ",", ""), ".", "")
            ' Rendimentos_Ano is 14 wide, like the earlier-years value, and goes through the same
            ' separator removal.
            Campo_3_J02_Rendimentos_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Rendimentos_Ano, 14, "0")
            Dim Campo_3_J02_Tipo_Rendimento As String = ""
            ' Pads the income type with spaces to 3 characters. A code of 3 or more characters, or
            ' an empty one, is written unchanged, so the code must be 1 to 3 characters to keep
            ' the record at 172.
            Select Case Len(linha.Tipo_Rendimento)
                ' A one-character code such as "A" becomes "A" plus two spaces. Case 2 below turns
                ' "EE" into "EE" plus one space, so either way the field is 3 wide.
                Case 1
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento & "  "
                Case 2
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento & " "
                Case Else
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento
            End Select
            Dim Campo_3_J02_Local_Rendimentos As String = ""
            ' Pads the place of income to 2 characters. Any other length is written as is, so the
            ' value must be 1 or 2 characters long.
            If Len(linha.Local_Rendimento) = 1 Then
                ' A one-character place value gains one trailing space to fill its 2-character
                ' field. A two-character value is written unchanged by the Else branch.
                Campo_3_J02_Local_Rendimentos = linha.Local_Rendimento & " "
            Else
                Campo_3_J02_Local_Rendimentos = linha.Local_Rendimento
            End If

            ' Each J02 amount is formatted even when it is zero. J01 instead keeps a literal
            ' default for zero sums, so the digits written for a zero amount here are whatever the
            ' formatter returns for 0.
            Dim Campo_3_J02_Retencao_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Retencao_Ano, CaracterSeparadorDecimal), ",", ""), ".", "")
            ' The four amounts that follow Tipo_Rendimento and Local_Rendimento are each 13 wide,
            ' narrower than the two 14-wide amounts earlier in the record.
            Campo_3_J02_Retencao_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Retencao_Ano, 13, "0")
            Dim Campo_3_J02_Contribuicao_Final As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Contribuicao_Final, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Contribuicao_Final = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Contribuicao_Final, 13, "0")
            Dim Campo_3_J02_Quotizacao_Sindicatos As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Quotizacao_Sindicatos, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Quotizacao_Sindicatos = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Quotizacao_Sindicatos, 13, "0")
            Dim Campo_3_J02_Desconto_IRSSuplementar As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Desconto_IRSSuplementar, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Desconto_IRSSuplementar = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Desconto_IRSSuplementar, 13, "0")

            ' The J02 widths are 3 + 7 + 9 + 14 + 2 + 4 + 14 + 3 + 2 + four 13-digit amounts + 62
            ' spaces = 172.
            LinhaFicheiro = "J02" & Campo_3_J02_Sequencial_Registo & Campo_3_J02_NIF_Beneficiario & Campo_3_J02_Valor_Anos_Anteriores & _
            Campo_3_J02_Dedicao_Exclusiva & Campo_3_J02_Numero_Anos & Campo_3_J02_Rendimentos_Ano & Campo_3_J02_Tipo_Rendimento & _
            Campo_3_J02_Local_Rendimentos & Campo_3_J02_Retencao_Ano & _
            Campo_3_J02_Contribuicao_Final & Campo_3_J02_Quotizacao_Sindicatos & _
            Campo_3_J02_Desconto_IRSSuplementar & _
            ColocaValoresParaPreencheString_Direita("", 62, " ")
            ' Each J02 is appended as soon as it is built, so the J02 order in the file is the
            ' list order and the 7-digit sequence numbers rise by one per entry.
            Texto.AppendLine(LinhaFicheiro)

        Next

        '=================================
        '=== Campo 3 J99 - Registo Final
        '=================================
        Dim Campo_3_J99_TotalRetencao_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(SomatorioBaseA + SomatorioBaseB + SomatorioBaseC + _
                                                                                                                              SomatorioBaseD + SomatorioBaseE + SomatorioBaseF + _
                                                                                                                              SomatorioBaseG + SomatorioBaseH, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' The value above is the sum of the eight J01 bases rounded to 2 decimals. That rounding
        ' keeps Double drift from many additions out of the digits.
        Campo_3_J99_TotalRetencao_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_TotalRetencao_Ano, 15, "0")

        ' The same string is written twice, so the first two J99 fields are always equal.
        Dim Campo_3_J99_TotalRetencao_Ano_2 As String = Campo_3_J99_TotalRetencao_Ano '15
        ' This field is filled from TotalRetencao_Ano, the retention of every line whatever its
        ' income type. TotalContribuicao_Final goes into the 14-wide _Funcionarios field below.
        Dim Campo_3_J99_Total_Contribuicao_Final As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalRetencao_Ano, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' This J99 field is 15 wide, like the two retention fields in front of it.
        Campo_3_J99_Total_Contribuicao_Final = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Contribuicao_Final, 15, "0")
        Dim Campo_3_J99_Total_Rendimentos_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalRendimentos_Ano, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' Total income of every line, rounded to 2 decimals and then stripped of separators, 15
        ' wide.
        Campo_3_J99_Total_Rendimentos_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Rendimentos_Ano, 15, "0")
        Dim Campo_3_J99_Total_Valor_Anos_Anteriores As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalValoresAnosAnteriores, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' Total of AnosAnteriores_Valor for every line. In J02 the same values are 14 wide, here
        ' they are 15.
        Campo_3_J99_Total_Valor_Anos_Anteriores = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Valor_Anos_Anteriores, 15, "0")
        Dim Campo_3_J99_Total_Contribuicao_Final_Funcionarios As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalContribuicao_Final, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' Example of the rounding: contributions 0.1 and 0.2 add up as a Double to
        ' 0.30000000000000004. Arredonda(…, 2) brings this to 0.3 before formatting, so no stray
        ' digits reach this 14-wide field.
        Campo_3_J99_Total_Contribuicao_Final_Funcionarios = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Contribuicao_Final_Funcionarios, 14, "0")
        Dim Campo_3_J99_Total_Quotizacao_Sindicatos As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalQuotizacao_Sindicatos, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' The union-fee total is formatted the same way and is 14 wide.
        Campo_3_J99_Total_Quotizacao_Sindicatos = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Quotizacao_Sindicatos, 14, "0")
        Dim Campo_3_J99_Total_Desconto_IRSSuplementar As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalDesconto_IRSSuplementar, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' This is the same Desconto_IRSSuplementar sum that Base H holds, computed again in the
        ' second pass and rounded here, while Base H is written unrounded.
        Campo_3_J99_Total_Desconto_IRSSuplementar = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Desconto_IRSSuplementar, 14, "0")

        ' Equal to the sequence number of the last J02, or 0000000 when the list is empty.
        Dim Campo_3_J99_TotalRegistosOutrosRendFuncionarios As String = ColocaValoresParaPreencheString_Esquerda(TotalLinhas, 7, "0") '* - total de registos da declaração

        ' The J99 widths are 3 + five 15-digit totals + three 14-digit totals + a 7-digit count +
        ' 45 spaces = 172.
        LinhaFicheiro = "J99" & Campo_3_J99_TotalRetencao_Ano & Campo_3_J99_TotalRetencao_Ano_2 & Campo_3_J99_Total_Contribuicao_Final & _
                           Campo_3_J99_Total_Rendimentos_Ano & Campo_3_J99_Total_Valor_Anos_Anteriores & Campo_3_J99_Total_Contribuicao_Final_Funcionarios & _
                           Campo_3_J99_Total_Quotizacao_Sindicatos & Campo_3_J99_Total_Desconto_IRSSuplementar & _
                           Campo_3_J99_TotalRegistosOutrosRendFuncionarios & _
                           ColocaValoresParaPreencheString_Direita("", 45, " ")
        ' J99 is appended after every J02, so it always follows the last J02, or directly follows
        ' J01 when the list is empty.
        Texto.AppendLine(LinhaFicheiro)

        '006
        LinhaFicheiro = "006" & ColocaValoresParaPreencheString_Esquerda(TotalLinhas + 5, 9, "0") & ColocaValoresParaPreencheString_Direita("", 160, " ")
        ' The 006 and 999 records carry fixed offsets from the J02 count. With 10 entries they
        ' hold 000000015 and 000000017, while the file has 19 lines. Adding or dropping any record
        ' outside the J02 loop means both offsets must be revisited.
        Texto.AppendLine(LinhaFicheiro)

        '999
        LinhaFicheiro = "999" & ColocaValoresParaPreencheString_Esquerda(TotalLinhas + 7, 9, "0") & ColocaValoresParaPreencheString_Direita("", 160, " ")
        ' 999 is the last record and has the same layout as 006: 3 + 9 digits + 160 spaces = 172.
        Texto.AppendLine(LinhaFicheiro)


        ' The builder is returned without being converted. Turning it into text or a file is left
        ' to the caller.
        Return Texto
    End Function

    ''' <summary>
    ''' This is the 2022 layout: the same records as the 2020 builder, with "ASCII13" in 001 and an
    ''' extra 8-digit zero date in 003. From 2023 it hands over to the 2023 builder. Earlier years
    ''' are never sent back, so a direct call for a year before 2022 still writes this layout.
    ''' </summary>
    Public Function CriaFicheiroExportacaoIRS_2022(IDEscola As Integer, Ano As Integer,
                                  CodigoIRS As String, NIFEscola As String,
                                  FicheiroIRSValores As List(Of DTOLinhaFicheiroIRS)) As System.Text.StringBuilder


        ' Ano 2022 reaches the code below whether the call came from the 2020 builder or was made
        ' directly. Any year from 2023 returns the 2023 builder's result unchanged.
        If Ano >= 2023 Then
            Return CriaFicheiroExportacaoIRS_2023(IDEscola, Ano, CodigoIRS, NIFEscola, FicheiroIRSValores)
        End If
        ' From here to the end of the first pass, the setup matches the 2020 builder line by line.
        ' The two differ only in the version tag of 001 and in the extra field in 003.
        Dim LinhaFicheiro As String = ""
        Dim Texto As New System.Text.StringBuilder

        Dim CaracterSeparadorDecimal = UtilService.DaCaracterSeparadorDecimal

        'Somatorio das Rubricas Base - que servem para totais verificacao
        Dim SomatorioBaseA As Double = 0
        Dim SomatorioBaseB As Double = 0
        Dim SomatorioBaseC As Double = 0
        Dim SomatorioBaseD As Double = 0
        Dim SomatorioBaseE As Double = 0
        Dim SomatorioBaseF As Double = 0
        Dim SomatorioBaseG As Double = 0
        Dim SomatorioBaseH As Double = 0
        ' As in the 2020 builder, this counter drives the J02 sequence numbers and the J99, 006
        ' and 999 counts.
        Dim TotalLinhas As Integer = 0

        Dim TotalValoresAnosAnteriores As Double = 0
        Dim TotalRendimentos_Ano As Double = 0
        Dim TotalRetencao_Ano As Double = 0
        Dim TotalContribuicao_Final As Double = 0
        Dim TotalQuotizacao_Sindicatos As Double = 0
        Dim TotalDesconto_IRSSuplementar As Double = 0

        '001
        Dim DataExportacao As String = System.DateTime.Now.Year & IIf(System.DateTime.Now.Month < 10, "0", "") & System.DateTime.Now.Month & IIf(System.DateTime.Now.Day < 10, "0", "") & System.DateTime.Now.Day
        '002
        Dim DadosRendDeCategorias_Ano1 As String = Ano & "0101"
        ' Two 8-character period dates for 002, each built from Ano.
        Dim DadosRendDeCategorias_Ano2 As String = Ano & "1231"
        '003
        Dim Campo_3_Cod_IRS As String = ColocaValoresParaPreencheString_Esquerda(CodigoIRS, 4, "0")
        ' Reused in 002 and J01.
        Dim Campo_3_NIF As String = ColocaValoresParaPreencheString_Esquerda(NIFEscola, 9, "0")
        Dim Campo_3_Ano_Fiscal As String = Ano  '2014
        Dim Campo_3_Ano_Civil As String = "000000000"
        Dim Campo_3_NIF_Representante_Legal As String = ""
        Dim Campo_3_Nome_Declarante As String = "  " 'Não Preenchiddo, Deixar Espaço
        Dim Campo_3_Data_Assinatura As String = "00000000"
        ' This field is new in this layout: eight fixed zeros placed after the signature date. It
        ' is why the 003 pad shrinks from 110 to 102 spaces.
        Dim Campo_3_Data_Autorizacao_Pagamento_Prestador_Servicos As String = "00000000"

        Dim Escola As New InovarDal.DALPESSOAL.Escola(IDEscola)
        ' The representative NIF is compared with DBNull.Value, so only a row holding a value for
        ' it fills the field.
        If Escola.NIFRepresentanteLegal IsNot DBNull.Value Then
            Campo_3_NIF_Representante_Legal = ColocaValoresParaPreencheString_Esquerda(Escola.NIFRepresentanteLegal, 9, "0")
        End If


        '001
        LinhaFicheiro = "001ASCII13" & DataExportacao & ColocaValoresParaPreencheString_Direita("", 154, " ")
        ' The version tag ASCII13 is the only change in 001 compared with the 2020 builder. The
        ' width stays 10 + 8 + 154 = 172.
        Texto.AppendLine(LinhaFicheiro)

        '002
        LinhaFicheiro = "002DANUAL" & Campo_3_NIF & DadosRendDeCategorias_Ano1 & DadosRendDeCategorias_Ano2 & Ano & "EUR" & ColocaValoresParaPreencheString_Direita("", 131, " ")
        Texto.AppendLine(LinhaFicheiro)

        '003
        LinhaFicheiro = "003" & Campo_3_Cod_IRS & "000000000000000001000000000" & Campo_3_NIF_Representante_Legal & Campo_3_Ano_Civil & Campo_3_Nome_Declarante & Campo_3_Data_Assinatura & Campo_3_Data_Autorizacao_Pagamento_Prestador_Servicos & ColocaValoresParaPreencheString_Direita("", 102, " ")
        ' 003 here is 62 characters, the extra 8-digit field and 102 spaces, which keeps it at
        ' 172.
        Texto.AppendLine(LinhaFicheiro)

        '004
        LinhaFicheiro = "0040000000001000000" & ColocaValoresParaPreencheString_Direita("", 153, " ")
        ' 004 and 005 are the same fixed records as in the 2020 builder.
        Texto.AppendLine(LinhaFicheiro)

        '005
        LinhaFicheiro = "005001" & ColocaValoresParaPreencheString_Direita("", 166, " ")
        Texto.AppendLine(LinhaFicheiro)

        ' The first pass must still finish before J01 is written, because J01 comes before every
        ' J02.
        For Each linha In FicheiroIRSValores
            ' This uses the same code-to-base mapping as the 2020 builder, so "E" feeds Base C,
            ' and codes outside the list stay out of the bases.
            Select Case linha.Tipo_Rendimento
                Case "A"
                    SomatorioBaseA += linha.Retencao_Ano
                Case "B"
                    SomatorioBaseB += linha.Retencao_Ano
                Case "E"
                    SomatorioBaseC += linha.Retencao_Ano
                Case "EE"
                    SomatorioBaseD += linha.Retencao_Ano
                Case "F"
                    SomatorioBaseE += linha.Retencao_Ano
                Case "G"
                    SomatorioBaseF += linha.Retencao_Ano
                Case "H"
                    SomatorioBaseG += linha.Retencao_Ano
            End Select
            ' Desconto_IRSSuplementar goes into Base H for every line, whatever its income type.
            SomatorioBaseH += linha.Desconto_IRSSuplementar
        Next

        '===================
        '=== Campo 3 J01 ==
        '===================
        Dim Campo_3_J01_Base_A As String = "0000000000000"
        If SomatorioBaseA <> 0 Then
            Campo_3_J01_Base_A = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseA, CaracterSeparadorDecimal), ",", ""), ".", "")
            ' Each nonzero base has "," and "." removed and is padded on the left with zeros to
            ' 13, the same as in the 2020 builder.
            Campo_3_J01_Base_A = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_A, 13, "0")
        End If
        Dim Campo_3_J01_Base_B As String = "0000000000000"
        If SomatorioBaseB <> 0 Then
            Campo_3_J01_Base_B = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseB, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_B = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_B, 13, "0")
        End If
        Dim Campo_3_J01_Base_C As String = "0000000000000"
        If SomatorioBaseC <> 0 Then
            Campo_3_J01_Base_C = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseC, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_C = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_C, 13, "0")
        End If
        Dim Campo_3_J01_Base_D As String = "0000000000000"
        If SomatorioBaseD <> 0 Then
            Campo_3_J01_Base_D = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseD, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_D = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_D, 13, "0")
        End If
        Dim Campo_3_J01_Base_E As String = "0000000000000"
        If SomatorioBaseE <> 0 Then
            Campo_3_J01_Base_E = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseE, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_E = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_E, 13, "0")
        End If
        Dim Campo_3_J01_Base_F As String = "0000000000000"
        If SomatorioBaseF <> 0 Then
            Campo_3_J01_Base_F = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseF, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_F = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_F, 13, "0")
        End If
        Dim Campo_3_J01_Base_G As String = "0000000000000"
        If SomatorioBaseG <> 0 Then
            Campo_3_J01_Base_G = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseG, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_G = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_G, 13, "0")
        End If
        ' Base H again fills positions 147 to 159, after the 39 zeros.
        Dim Campo_3_J01_Base_H As String = "0000000000000"
        If SomatorioBaseH <> 0 Then
            Campo_3_J01_Base_H = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseH, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_H = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_H, 13, "0")
        End If

        ' The 39 zeros are three 13-wide amounts written between Base G and Base H.
        Dim Campo_3_J01_NaoResidentes_ADH As String = "000000000000000000000000000000000000000" '39 Zeros, são 13 zeros repetidos 3 vezes

        '005
        LinhaFicheiro = "J01" & Campo_3_NIF & Ano & Campo_3_J01_Base_A & Campo_3_J01_Base_B & Campo_3_J01_Base_C & Campo_3_J01_Base_D & Campo_3_J01_Base_E & Campo_3_J01_Base_F & Campo_3_J01_Base_G & Campo_3_J01_NaoResidentes_ADH & Campo_3_J01_Base_H & ColocaValoresParaPreencheString_Direita("", 13, " ")
        ' The J01 width is unchanged from the 2020 builder: 159 characters of data plus 13 spaces.
        Texto.AppendLine(LinhaFicheiro)

        ' This second pass both adds to the J99 totals and writes one J02 per entry. The J02
        ' layout here is identical to the 2020 builder.
        For Each linha In FicheiroIRSValores

            TotalValoresAnosAnteriores += linha.AnosAnteriores_Valor
            TotalRendimentos_Ano += linha.Rendimentos_Ano
            TotalRetencao_Ano += linha.Retencao_Ano
            TotalContribuicao_Final += linha.Contribuicao_Final
            TotalQuotizacao_Sindicatos += linha.Quotizacao_Sindicatos
            TotalDesconto_IRSSuplementar += linha.Desconto_IRSSuplementar

            ' This rises before formatting, so the first J02 is numbered 0000001.
            TotalLinhas += 1
            '===================
            '=== Campo 3 J02 ==
            '===================
            Dim Campo_3_J02_Sequencial_Registo As String = ColocaValoresParaPreencheString_Esquerda(TotalLinhas, 7, "0")
            ' The beneficiary NIF is padded on the left with zeros to 9.
            Dim Campo_3_J02_NIF_Beneficiario As String = ColocaValoresParaPreencheString_Esquerda(linha.NIF_Funcionario, 9, "0")
            'valor dos anos anterior
            Dim Campo_3_J02_Valor_Anos_Anteriores As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.AnosAnteriores_Valor, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Valor_Anos_Anteriores = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Valor_Anos_Anteriores, 14, "0")
            Dim Campo_3_J02_Dedicao_Exclusiva As String = "00" 'Campo em Branco
            Dim Campo_3_J02_Numero_Anos As String = ColocaValoresParaPreencheString_Esquerda(linha.AnosAnteriores_NumAnos, 4, "0")
            Dim Campo_3_J02_Rendimentos_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Rendimentos_Ano, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Rendimentos_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Rendimentos_Ano, 14, "0")
            Dim Campo_3_J02_Tipo_Rendimento As String = ""
            ' Income-type codes of one or two characters are padded to 3. Other lengths are
            ' written unchanged.
            Select Case Len(linha.Tipo_Rendimento)
                Case 1
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento & "  "
                Case 2
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento & " "
                Case Else
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento
            End Select
            Dim Campo_3_J02_Local_Rendimentos As String = ""
            ' Place values of one character gain a trailing space.
            If Len(linha.Local_Rendimento) = 1 Then
                Campo_3_J02_Local_Rendimentos = linha.Local_Rendimento & " "
            Else
                Campo_3_J02_Local_Rendimentos = linha.Local_Rendimento
            End If

            Dim Campo_3_J02_Retencao_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Retencao_Ano, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Retencao_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Retencao_Ano, 13, "0")
            Dim Campo_3_J02_Contribuicao_Final As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Contribuicao_Final, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Contribuicao_Final = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Contribuicao_Final, 13, "0")
            Dim Campo_3_J02_Quotizacao_Sindicatos As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Quotizacao_Sindicatos, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Quotizacao_Sindicatos = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Quotizacao_Sindicatos, 13, "0")
            Dim Campo_3_J02_Desconto_IRSSuplementar As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Desconto_IRSSuplementar, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Desconto_IRSSuplementar = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Desconto_IRSSuplementar, 13, "0")

            ' The record is 3 + 7 + 9 + 14 + 2 + 4 + 14 + 3 + 2 + 4 × 13 + 62 = 172.
            LinhaFicheiro = "J02" & Campo_3_J02_Sequencial_Registo & Campo_3_J02_NIF_Beneficiario & Campo_3_J02_Valor_Anos_Anteriores & _
            Campo_3_J02_Dedicao_Exclusiva & Campo_3_J02_Numero_Anos & Campo_3_J02_Rendimentos_Ano & Campo_3_J02_Tipo_Rendimento & _
            Campo_3_J02_Local_Rendimentos & Campo_3_J02_Retencao_Ano & _
            Campo_3_J02_Contribuicao_Final & Campo_3_J02_Quotizacao_Sindicatos & _
            Campo_3_J02_Desconto_IRSSuplementar & _
            ColocaValoresParaPreencheString_Direita("", 62, " ")
            ' J02 records appear in list order.
            Texto.AppendLine(LinhaFicheiro)

        Next

        '=================================
        '=== Campo 3 J99 - Registo Final
        '=================================
        Dim Campo_3_J99_TotalRetencao_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(SomatorioBaseA + SomatorioBaseB + SomatorioBaseC + _
                                                                                                                              SomatorioBaseD + SomatorioBaseE + SomatorioBaseF + _
                                                                                                                              SomatorioBaseG + SomatorioBaseH, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' The sum of the eight bases is rounded to 2 decimals, then stripped of separators and
        ' padded on the left to 15. The next field repeats the same string.
        Campo_3_J99_TotalRetencao_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_TotalRetencao_Ano, 15, "0")

        Dim Campo_3_J99_TotalRetencao_Ano_2 As String = Campo_3_J99_TotalRetencao_Ano '15
        ' As in the 2020 builder, this field holds the retention of every line, not the
        ' contribution total.
        Dim Campo_3_J99_Total_Contribuicao_Final As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalRetencao_Ano, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' TotalRetencao_Ano covers every line, so it can differ from the base sum above when some
        ' lines have a code outside the mapping.
        Campo_3_J99_Total_Contribuicao_Final = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Contribuicao_Final, 15, "0")
        Dim Campo_3_J99_Total_Rendimentos_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalRendimentos_Ano, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        Campo_3_J99_Total_Rendimentos_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Rendimentos_Ano, 15, "0")
        Dim Campo_3_J99_Total_Valor_Anos_Anteriores As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalValoresAnosAnteriores, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        Campo_3_J99_Total_Valor_Anos_Anteriores = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Valor_Anos_Anteriores, 15, "0")
        Dim Campo_3_J99_Total_Contribuicao_Final_Funcionarios As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalContribuicao_Final, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' The contribution total is 14 wide, as in the 2020 builder.
        Campo_3_J99_Total_Contribuicao_Final_Funcionarios = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Contribuicao_Final_Funcionarios, 14, "0")
        Dim Campo_3_J99_Total_Quotizacao_Sindicatos As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalQuotizacao_Sindicatos, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        Campo_3_J99_Total_Quotizacao_Sindicatos = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Quotizacao_Sindicatos, 14, "0")
        Dim Campo_3_J99_Total_Desconto_IRSSuplementar As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalDesconto_IRSSuplementar, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        Campo_3_J99_Total_Desconto_IRSSuplementar = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Desconto_IRSSuplementar, 14, "0")

        ' 7 digits, equal to the last J02 sequence number.
        Dim Campo_3_J99_TotalRegistosOutrosRendFuncionarios As String = ColocaValoresParaPreencheString_Esquerda(TotalLinhas, 7, "0") '* - total de registos da declaração

        LinhaFicheiro = "J99" & Campo_3_J99_TotalRetencao_Ano & Campo_3_J99_TotalRetencao_Ano_2 & Campo_3_J99_Total_Contribuicao_Final & _
                           Campo_3_J99_Total_Rendimentos_Ano & Campo_3_J99_Total_Valor_Anos_Anteriores & Campo_3_J99_Total_Contribuicao_Final_Funcionarios & _
                           Campo_3_J99_Total_Quotizacao_Sindicatos & Campo_3_J99_Total_Desconto_IRSSuplementar & _
                           Campo_3_J99_TotalRegistosOutrosRendFuncionarios & _
                           ColocaValoresParaPreencheString_Direita("", 45, " ")
        ' J99 follows the last J02, or directly follows J01 when the list is empty.
        Texto.AppendLine(LinhaFicheiro)

        '006
        LinhaFicheiro = "006" & ColocaValoresParaPreencheString_Esquerda(TotalLinhas + 5, 9, "0") & ColocaValoresParaPreencheString_Direita("", 160, " ")
        ' These are the same fixed offsets from the J02 count as in the 2020 builder: +5 for 006
        ' and +7 for 999.
        Texto.AppendLine(LinhaFicheiro)

        '999
        LinhaFicheiro = "999" & ColocaValoresParaPreencheString_Esquerda(TotalLinhas + 7, 9, "0") & ColocaValoresParaPreencheString_Direita("", 160, " ")
        ' With 3 entries, 006 holds 000000008 and this record holds 000000010, in a file of 12
        ' lines.
        Texto.AppendLine(LinhaFicheiro)


        ' The caller receives the builder with every record ending in a line terminator.
        Return Texto
    End Function

    ''' <summary>
    ''' This is the 2023 layout, used for 2023 and every later year with no further redirect. It
    ''' adds "ASCII14" in 001 and a one-character field in 003. The first pass, the J01 bases, the
    ''' J02 records and the J99, 006 and 999 records are built exactly as in the 2020 builder.
    ''' </summary>
    Public Function CriaFicheiroExportacaoIRS_2023(IDEscola As Integer, Ano As Integer,
                              CodigoIRS As String, NIFEscola As String,
                              FicheiroIRSValores As List(Of DTOLinhaFicheiroIRS)) As System.Text.StringBuilder


        ' There is no year check here. Every Ano that reaches this builder, directly or through
        ' the other two, is written in this layout.
        Dim LinhaFicheiro As String = ""
        Dim Texto As New System.Text.StringBuilder

        Dim CaracterSeparadorDecimal = UtilService.DaCaracterSeparadorDecimal

        'Somatorio das Rubricas Base - que servem para totais verificacao
        Dim SomatorioBaseA As Double = 0
        Dim SomatorioBaseB As Double = 0
        Dim SomatorioBaseC As Double = 0
        Dim SomatorioBaseD As Double = 0
        Dim SomatorioBaseE As Double = 0
        Dim SomatorioBaseF As Double = 0
        Dim SomatorioBaseG As Double = 0
        Dim SomatorioBaseH As Double = 0
        ' Counts the J02 records for the sequence numbers and for the J99, 006 and 999 counts.
        Dim TotalLinhas As Integer = 0

        Dim TotalValoresAnosAnteriores As Double = 0
        Dim TotalRendimentos_Ano As Double = 0
        Dim TotalRetencao_Ano As Double = 0
        Dim TotalContribuicao_Final As Double = 0
        Dim TotalQuotizacao_Sindicatos As Double = 0
        ' As in the other builders, the six totals are filled only in the second pass.
        Dim TotalDesconto_IRSSuplementar As Double = 0

        '001
        Dim DataExportacao As String = System.DateTime.Now.Year & IIf(System.DateTime.Now.Month < 10, "0", "") & System.DateTime.Now.Month & IIf(System.DateTime.Now.Day < 10, "0", "") & System.DateTime.Now.Day
        '002
        Dim DadosRendDeCategorias_Ano1 As String = Ano & "0101"
        ' Start and end of the declared year for 002.
        Dim DadosRendDeCategorias_Ano2 As String = Ano & "1231"
        '003
        Dim Campo_3_Cod_IRS As String = ColocaValoresParaPreencheString_Esquerda(CodigoIRS, 4, "0")
        ' The 9-character school NIF, used in 002 and J01.
        Dim Campo_3_NIF As String = ColocaValoresParaPreencheString_Esquerda(NIFEscola, 9, "0")
        Dim Campo_3_Ano_Fiscal As String = Ano  '2014
        Dim Campo_3_Ano_Civil As String = "000000000"
        Dim Campo_3_NIF_Representante_Legal As String = ""
        Dim Campo_3_Nome_Declarante As String = "  " 'Não Preenchiddo, Deixar Espaço
        Dim Campo_3_Data_Assinatura As String = "00000000"
        ' The eight fixed zeros first added in the 2022 layout are kept here.
        Dim Campo_3_Data_Autorizacao_Pagamento_Prestador_Servicos As String = "00000000"
        ' A single space is the field added in this layout. It is the reason the 003 pad is 101
        ' rather than 102.
        Dim Campo_3_Data_Autorizacao_Entidade_Patronal As String = " "

        Dim Escola As New InovarDal.DALPESSOAL.Escola(IDEscola)
        ' Only a non-null representative NIF is padded to 9 and written.
        If Escola.NIFRepresentanteLegal IsNot DBNull.Value Then
            Campo_3_NIF_Representante_Legal = ColocaValoresParaPreencheString_Esquerda(Escola.NIFRepresentanteLegal, 9, "0")
        End If


        '001
        LinhaFicheiro = "001ASCII14" & DataExportacao & ColocaValoresParaPreencheString_Direita("", 154, " ")
        ' The version tag is ASCII14. The rest of 001 is unchanged: an 8-digit date and 154
        ' spaces.
        Texto.AppendLine(LinhaFicheiro)

        '002
        LinhaFicheiro = "002DANUAL" & Campo_3_NIF & DadosRendDeCategorias_Ano1 & DadosRendDeCategorias_Ano2 & Ano & "EUR" & ColocaValoresParaPreencheString_Direita("", 131, " ")
        Texto.AppendLine(LinhaFicheiro)

        '003
        LinhaFicheiro = "003" & Campo_3_Cod_IRS & "000000000000000001000000000" & Campo_3_NIF_Representante_Legal & Campo_3_Ano_Civil & Campo_3_Nome_Declarante & Campo_3_Data_Assinatura & Campo_3_Data_Autorizacao_Pagamento_Prestador_Servicos & Campo_3_Data_Autorizacao_Entidade_Patronal & ColocaValoresParaPreencheString_Direita("", 101, " ")
        ' 003 here is 62 + 8 + 1 = 71 characters plus 101 spaces, 172 in all.
        Texto.AppendLine(LinhaFicheiro)

        '004
        LinhaFicheiro = "0040000000001000000" & ColocaValoresParaPreencheString_Direita("", 153, " ")
        Texto.AppendLine(LinhaFicheiro)

        '005
        LinhaFicheiro = "005001" & ColocaValoresParaPreencheString_Direita("", 166, " ")
        Texto.AppendLine(LinhaFicheiro)

        ' The first pass must cover the whole list before J01, since J01 precedes the J02 records.
        For Each linha In FicheiroIRSValores
            ' This uses the same code-to-base mapping as the 2020 builder, so "E" feeds Base C,
            ' and codes outside the list stay out of the bases.
            Select Case linha.Tipo_Rendimento
                Case "A"
                    SomatorioBaseA += linha.Retencao_Ano
                Case "B"
                    SomatorioBaseB += linha.Retencao_Ano
                Case "E"
                    SomatorioBaseC += linha.Retencao_Ano
                Case "EE"
                    SomatorioBaseD += linha.Retencao_Ano
                Case "F"
                    SomatorioBaseE += linha.Retencao_Ano
                Case "G"
                    SomatorioBaseF += linha.Retencao_Ano
                Case "H"
                    SomatorioBaseG += linha.Retencao_Ano
            End Select
            ' Base H collects Desconto_IRSSuplementar from every line.
            SomatorioBaseH += linha.Desconto_IRSSuplementar
        Next

        '===================
        '=== Campo 3 J01 ==
        '===================
        Dim Campo_3_J01_Base_A As String = "0000000000000"
        If SomatorioBaseA <> 0 Then
            Campo_3_J01_Base_A = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseA, CaracterSeparadorDecimal), ",", ""), ".", "")
            ' A nonzero base such as "123450" after separator removal is padded to
            ' "0000000123450". A zero base keeps the 13-zero default.
            Campo_3_J01_Base_A = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_A, 13, "0")
        End If
        Dim Campo_3_J01_Base_B As String = "0000000000000"
        If SomatorioBaseB <> 0 Then
            Campo_3_J01_Base_B = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseB, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_B = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_B, 13, "0")
        End If
        Dim Campo_3_J01_Base_C As String = "0000000000000"
        If SomatorioBaseC <> 0 Then
            Campo_3_J01_Base_C = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseC, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_C = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_C, 13, "0")
        End If
        Dim Campo_3_J01_Base_D As String = "0000000000000"
        If SomatorioBaseD <> 0 Then
            Campo_3_J01_Base_D = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseD, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_D = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_D, 13, "0")
        End If
        Dim Campo_3_J01_Base_E As String = "0000000000000"
        If SomatorioBaseE <> 0 Then
            Campo_3_J01_Base_E = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseE, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_E = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_E, 13, "0")
        End If
        Dim Campo_3_J01_Base_F As String = "0000000000000"
        If SomatorioBaseF <> 0 Then
            Campo_3_J01_Base_F = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseF, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_F = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_F, 13, "0")
        End If
        Dim Campo_3_J01_Base_G As String = "0000000000000"
        If SomatorioBaseG <> 0 Then
            Campo_3_J01_Base_G = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseG, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_G = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_G, 13, "0")
        End If
        ' Base H fills positions 147 to 159 of J01.
        Dim Campo_3_J01_Base_H As String = "0000000000000"
        If SomatorioBaseH <> 0 Then
            Campo_3_J01_Base_H = Replace(Replace(ColocaZerosNasCasasDecimais(SomatorioBaseH, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J01_Base_H = ColocaValoresParaPreencheString_Esquerda(Campo_3_J01_Base_H, 13, "0")
        End If

        Dim Campo_3_J01_NaoResidentes_ADH As String = "000000000000000000000000000000000000000" '39 Zeros, são 13 zeros repetidos 3 vezes

        '005
        LinhaFicheiro = "J01" & Campo_3_NIF & Ano & Campo_3_J01_Base_A & Campo_3_J01_Base_B & Campo_3_J01_Base_C & Campo_3_J01_Base_D & Campo_3_J01_Base_E & Campo_3_J01_Base_F & Campo_3_J01_Base_G & Campo_3_J01_NaoResidentes_ADH & Campo_3_J01_Base_H & ColocaValoresParaPreencheString_Direita("", 13, " ")
        ' J01 is 159 characters of data plus 13 spaces.
        Texto.AppendLine(LinhaFicheiro)

        ' This second pass adds to the J99 totals and writes the J02 records in list order.
        For Each linha In FicheiroIRSValores

            TotalValoresAnosAnteriores += linha.AnosAnteriores_Valor
            TotalRendimentos_Ano += linha.Rendimentos_Ano
            TotalRetencao_Ano += linha.Retencao_Ano
            TotalContribuicao_Final += linha.Contribuicao_Final
            TotalQuotizacao_Sindicatos += linha.Quotizacao_Sindicatos
            TotalDesconto_IRSSuplementar += linha.Desconto_IRSSuplementar

            ' The first J02 gets 0000001. The final value is the J02 count.
            TotalLinhas += 1
            '===================
            '=== Campo 3 J02 ==
            '===================
            Dim Campo_3_J02_Sequencial_Registo As String = ColocaValoresParaPreencheString_Esquerda(TotalLinhas, 7, "0")
            ' The employee NIF is padded on the left with zeros to 9.
            Dim Campo_3_J02_NIF_Beneficiario As String = ColocaValoresParaPreencheString_Esquerda(linha.NIF_Funcionario, 9, "0")
            'valor dos anos anterior
            Dim Campo_3_J02_Valor_Anos_Anteriores As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.AnosAnteriores_Valor, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Valor_Anos_Anteriores = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Valor_Anos_Anteriores, 14, "0")
            Dim Campo_3_J02_Dedicao_Exclusiva As String = "00" 'Campo em Branco
            ' The number of years is padded to 4, so 12 becomes "0012".
            Dim Campo_3_J02_Numero_Anos As String = ColocaValoresParaPreencheString_Esquerda(linha.AnosAnteriores_NumAnos, 4, "0")
            Dim Campo_3_J02_Rendimentos_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Rendimentos_Ano, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Rendimentos_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Rendimentos_Ano, 14, "0")
            Dim Campo_3_J02_Tipo_Rendimento As String = ""
            ' Codes of length 1 or 2 are padded with spaces to 3.
            Select Case Len(linha.Tipo_Rendimento)
                Case 1
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento & "  "
                Case 2
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento & " "
                Case Else
                    Campo_3_J02_Tipo_Rendimento = linha.Tipo_Rendimento
            End Select
            Dim Campo_3_J02_Local_Rendimentos As String = ""
            ' A one-character place value gains a space to fill 2.
            If Len(linha.Local_Rendimento) = 1 Then
                Campo_3_J02_Local_Rendimentos = linha.Local_Rendimento & " "
            Else
                Campo_3_J02_Local_Rendimentos = linha.Local_Rendimento
            End If

            Dim Campo_3_J02_Retencao_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Retencao_Ano, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Retencao_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Retencao_Ano, 13, "0")
            Dim Campo_3_J02_Contribuicao_Final As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Contribuicao_Final, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Contribuicao_Final = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Contribuicao_Final, 13, "0")
            Dim Campo_3_J02_Quotizacao_Sindicatos As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Quotizacao_Sindicatos, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Quotizacao_Sindicatos = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Quotizacao_Sindicatos, 13, "0")
            Dim Campo_3_J02_Desconto_IRSSuplementar As String = Replace(Replace(ColocaZerosNasCasasDecimais(linha.Desconto_IRSSuplementar, CaracterSeparadorDecimal), ",", ""), ".", "")
            Campo_3_J02_Desconto_IRSSuplementar = ColocaValoresParaPreencheString_Esquerda(Campo_3_J02_Desconto_IRSSuplementar, 13, "0")

            ' Same J02 layout as the other builders: 110 characters of fields plus 62 spaces.
            LinhaFicheiro = "J02" & Campo_3_J02_Sequencial_Registo & Campo_3_J02_NIF_Beneficiario & Campo_3_J02_Valor_Anos_Anteriores & _
            Campo_3_J02_Dedicao_Exclusiva & Campo_3_J02_Numero_Anos & Campo_3_J02_Rendimentos_Ano & Campo_3_J02_Tipo_Rendimento & _
            Campo_3_J02_Local_Rendimentos & Campo_3_J02_Retencao_Ano & _
            Campo_3_J02_Contribuicao_Final & Campo_3_J02_Quotizacao_Sindicatos & _
            Campo_3_J02_Desconto_IRSSuplementar & _
            ColocaValoresParaPreencheString_Direita("", 62, " ")
            Texto.AppendLine(LinhaFicheiro)

        Next

        '=================================
        '=== Campo 3 J99 - Registo Final
        '=================================
        Dim Campo_3_J99_TotalRetencao_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(SomatorioBaseA + SomatorioBaseB + SomatorioBaseC + _
                                                                                                                              SomatorioBaseD + SomatorioBaseE + SomatorioBaseF + _
                                                                                                                              SomatorioBaseG + SomatorioBaseH, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' The eight bases are added, rounded to 2 decimals and padded to 15. The next field copies
        ' this string.
        Campo_3_J99_TotalRetencao_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_TotalRetencao_Ano, 15, "0")

        Dim Campo_3_J99_TotalRetencao_Ano_2 As String = Campo_3_J99_TotalRetencao_Ano '15
        ' As in the 2020 builder, this field holds the retention of every line, not the
        ' contribution total.
        Dim Campo_3_J99_Total_Contribuicao_Final As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalRetencao_Ano, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' Filled from the retention of every line, 15 wide.
        Campo_3_J99_Total_Contribuicao_Final = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Contribuicao_Final, 15, "0")
        Dim Campo_3_J99_Total_Rendimentos_Ano As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalRendimentos_Ano, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        Campo_3_J99_Total_Rendimentos_Ano = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Rendimentos_Ano, 15, "0")
        Dim Campo_3_J99_Total_Valor_Anos_Anteriores As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalValoresAnosAnteriores, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        Campo_3_J99_Total_Valor_Anos_Anteriores = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Valor_Anos_Anteriores, 15, "0")
        Dim Campo_3_J99_Total_Contribuicao_Final_Funcionarios As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalContribuicao_Final, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' The contribution total, rounded and 14 wide.
        Campo_3_J99_Total_Contribuicao_Final_Funcionarios = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Contribuicao_Final_Funcionarios, 14, "0")
        Dim Campo_3_J99_Total_Quotizacao_Sindicatos As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalQuotizacao_Sindicatos, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        Campo_3_J99_Total_Quotizacao_Sindicatos = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Quotizacao_Sindicatos, 14, "0")
        Dim Campo_3_J99_Total_Desconto_IRSSuplementar As String = Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(TotalDesconto_IRSSuplementar, 2), CaracterSeparadorDecimal), ",", ""), ".", "")
        ' The supplementary IRS discount total, rounded and 14 wide.
        Campo_3_J99_Total_Desconto_IRSSuplementar = ColocaValoresParaPreencheString_Esquerda(Campo_3_J99_Total_Desconto_IRSSuplementar, 14, "0")

        ' The J02 count in 7 digits.
        Dim Campo_3_J99_TotalRegistosOutrosRendFuncionarios As String = ColocaValoresParaPreencheString_Esquerda(TotalLinhas, 7, "0") '* - total de registos da declaração

        LinhaFicheiro = "J99" & Campo_3_J99_TotalRetencao_Ano & Campo_3_J99_TotalRetencao_Ano_2 & Campo_3_J99_Total_Contribuicao_Final & _
                           Campo_3_J99_Total_Rendimentos_Ano & Campo_3_J99_Total_Valor_Anos_Anteriores & Campo_3_J99_Total_Contribuicao_Final_Funcionarios & _
                           Campo_3_J99_Total_Quotizacao_Sindicatos & Campo_3_J99_Total_Desconto_IRSSuplementar & _
                           Campo_3_J99_TotalRegistosOutrosRendFuncionarios & _
                           ColocaValoresParaPreencheString_Direita("", 45, " ")
        ' J99 is written once, after the loop.
        Texto.AppendLine(LinhaFicheiro)

        '006
        LinhaFicheiro = "006" & ColocaValoresParaPreencheString_Esquerda(TotalLinhas + 5, 9, "0") & ColocaValoresParaPreencheString_Direita("", 160, " ")
        ' These are the same fixed offsets from the J02 count as in the 2020 builder: +5 for 006
        ' and +7 for 999.
        Texto.AppendLine(LinhaFicheiro)

        '999
        LinhaFicheiro = "999" & ColocaValoresParaPreencheString_Esquerda(TotalLinhas + 7, 9, "0") & ColocaValoresParaPreencheString_Direita("", 160, " ")
        ' The 999 count is the J02 count plus 7.
        Texto.AppendLine(LinhaFicheiro)


        ' Returns the builder, which every earlier builder passes back unchanged for years this
        ' method handles.
        Return Texto
    End Function

#End Region


    ''' <summary>
    ''' Lists staff with the given Activo state, keeping only rows whose Deleted is 0, ordered by
    ''' Nome. Docente must be 0 for everyone, 1 for Docente "S" or 2 for "N". Any other value leaves
    ''' ds with no table, and ds.Tables(0) below throws.
    ''' </summary>
    Public Function GetListaPessoal_ParaExp_NaoExp(Activo As Boolean, Docente As Integer) As List(Of DTOListaPessoal)

        ' Filled in query order, so the list is sorted by Nome.
        Dim Lista As New List(Of DTOListaPessoal)
        ' Created empty so that ds is never Nothing. Only one of the three cases below replaces it
        ' with a query result.
        Dim ds As New DataSet

        ' Docente picks the query: 0 has no Docente filter, while 1 and 2 add a Docente filter to
        ' the same select.
        Select Case Docente
            Case 0
                ' Selects seven columns from Pessoal. Activo is turned into 1 or 0 by IIf and
                ' compared with the column, and Deleted must be 0. Rows are sorted ascending by
                ' Nome.
                ds = DB.Select(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                         InovarDal.DALPESSOAL.Pessoal.Columns.Nome, InovarDal.DALPESSOAL.Pessoal.Columns.Docente, InovarDal.DALPESSOAL.Pessoal.Columns.Cf,
                         InovarDal.DALPESSOAL.Pessoal.Columns.Activo,
                         InovarDal.DALPESSOAL.Pessoal.Columns.ExportarParaIGEFE) _
                            .From(InovarDal.DALPESSOAL.Pessoal.Schema) _
                            .Where(InovarDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Activo = True, 1, 0)) _
                            .And(InovarDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                            .OrderAsc(InovarDal.DALPESSOAL.Pessoal.Columns.Nome) _
                            .ExecuteDataSet
            Case 1
                ' Same as case 0, plus Docente LIKE "S". With no wildcard in the pattern, this
                ' acts as a match on the text S.
                ds = DB.Select(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                         InovarDal.DALPESSOAL.Pessoal.Columns.Nome, InovarDal.DALPESSOAL.Pessoal.Columns.Docente, InovarDal.DALPESSOAL.Pessoal.Columns.Cf,
                         InovarDal.DALPESSOAL.Pessoal.Columns.Activo,
                         InovarDal.DALPESSOAL.Pessoal.Columns.ExportarParaIGEFE) _
                            .From(InovarDal.DALPESSOAL.Pessoal.Schema) _
                            .Where(InovarDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Activo = True, 1, 0)) _
                            .And(InovarDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                            .And(InovarDal.DALPESSOAL.Pessoal.Columns.Docente).Like("S") _
                            .OrderAsc(InovarDal.DALPESSOAL.Pessoal.Columns.Nome) _
                            .ExecuteDataSet
            Case 2
                ' Same as case 1, but the Docente pattern is "N".
                ds = DB.Select(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                         InovarDal.DALPESSOAL.Pessoal.Columns.Nome, InovarDal.DALPESSOAL.Pessoal.Columns.Docente, InovarDal.DALPESSOAL.Pessoal.Columns.Cf,
                         InovarDal.DALPESSOAL.Pessoal.Columns.Activo,
                         InovarDal.DALPESSOAL.Pessoal.Columns.ExportarParaIGEFE) _
                            .From(InovarDal.DALPESSOAL.Pessoal.Schema) _
                            .Where(InovarDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Activo = True, 1, 0)) _
                            .And(InovarDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                            .And(InovarDal.DALPESSOAL.Pessoal.Columns.Docente).Like("N") _
                            .OrderAsc(InovarDal.DALPESSOAL.Pessoal.Columns.Nome) _
                            .ExecuteDataSet
        End Select

        ' Reads the first table of the result. For cases 0 to 2 this is the single table the query
        ' returns.
        For Each r As DataRow In ds.Tables(0).Rows
            ' Pk_Pessoal, NumProc and Nome go in as raw column values. Docente is trimmed of
            ' surrounding spaces. Cf, Activo and ExportarParaIGEFE go through DataRows.Try with
            ' "0", False and False as the fallback arguments. The column is selected as Numproc
            ' but read as "NumProc", which DataRow resolves because name lookup falls back to a
            ' case-insensitive match.
            Lista.Add(New DTOListaPessoal(r("Pk_Pessoal"), r("NumProc"), r("Nome"), Trim(r("Docente")),
                                          DataRows.[Try](Of String)(r, "Cf", "0"), "", "", DataRows.[Try](Of Boolean)(r, "Activo", False), "",
                                          DataRows.[Try](Of Boolean)(r, "ExportarParaIGEFE", False)))

        Next

        ' An empty result gives an empty list, not Nothing.
        Return Lista

    End Function

    ''' <summary>
    ''' Saves the IGEFE export flag per employee. Item1 is the employee ID, Item2 reaches only
    ''' SaveAlteracaoIdentificacao, and Item3 is both logged and stored in ExportarParaIGEFE. Each
    ''' employee is saved on its own, so an exception partway leaves the earlier ones saved.
    ''' </summary>
    Public Sub SaveListaPessoal_ParaExp_NaoExp(LPessoal As List(Of Tuple(Of Integer, Boolean, Boolean)), UtilizadorLOG As String)

        ' One instance serves every tuple in the list.
        Dim _PessoalService As New PessoalServiceNew

        ' The tuples are processed in list order. A duplicate ID is handled twice, logged twice
        ' and saved twice, and the last tuple's Item3 is the value that stays.
        For Each TP As Tuple(Of Integer, Boolean, Boolean) In LPessoal
            ' Item1 is the key used to load the employee row.
            Dim IDPessoal As Integer = TP.Item1

            ' Loads the employee through the data layer by primary key. IsNew below tells whether
            ' a row was found.
            Dim Pessoal As New InovarDal.DALPESSOAL.Pessoal(IDPessoal)
            ' An ID with no matching row is skipped before SaveAlteracaoIdentificacao runs, so it
            ' leaves no trace at all.
            If Pessoal.IsNew Then
                ' Skips to the next tuple without logging or saving anything for this ID.
                Continue For
            End If

            ' CStr on a Boolean gives "True" or "False". This call runs before Save, and nothing
            ' here undoes it if the Save below throws.
            _PessoalService.SaveAlteracaoIdentificacao(IDPessoal, "EXPORTAR_IGEFE", CStr(TP.Item2), CStr(TP.Item3), UtilizadorLOG)

            ' Item2 and Item3 are not compared, so a tuple whose two values are equal is still
            ' logged and saved.
            Pessoal.ExportarParaIGEFE = TP.Item3
            ' Saves this one employee with the same user name that was passed to the log call.
            ' Each pass of the loop commits separately.
            Pessoal.Save(UtilizadorLOG)
        Next

    End Sub

End Class

End Namespace
