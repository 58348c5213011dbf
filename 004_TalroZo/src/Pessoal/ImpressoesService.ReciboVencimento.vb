' Builds the DataTables behind printed pay documents: a salary receipt whose lines are split by
' financing source, and bank transfer maps that group each employee's net pay by bank. The
' discount helpers read abono sums or query rows for one salary record and return a value rounded
' to two decimals. UpdateDescontos_ReciboVencimento splits a discount row into an SFN part and a
' remainder, and its SFN list has the same shape as the list GenerateReciboVencimento_SFN pairs
' with earnings lines. Both bank maps read a bank-file DTO and derive a bank code per employee.
' They cache bank labels in a dictionary keyed by that code, then return one table per cached bank
' followed by a totals table.
Imports System.Linq.Queryable
Imports System.Xml.XPath
Imports InovarDal.DALGERAL
Imports InovarDal.DALPESSOAL
Imports InovarDal.SELECTS
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarDal.DALTESOURARIA
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsFACTURACAO
Imports TalroZo.DALDTOsGESAUD
Imports TalroZo.DALDTOsPESSOAL
Imports System.Linq
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.DTOsAvaliacao
Imports TalroZo.RELATORIOS.Alunos.EncEducProcInt
Imports TalroZo.RELATORIOS.Profissional
Imports TalroZo.RELATORIOS.Profissional.VencimentosReport
Imports System.ServiceModel.Security
Imports Telerik.Reporting
Imports InovarDal.DALCALENDARIOESCOLAR
Imports InovarDal.DALFINANCEIRO
Imports InovarDal.DALRECRUITMENT
Imports Telerik.Reporting.DataSources
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Dynamic
Imports InovarDal
Imports TalroZo.RELATORIOS.Common
Imports TalroZo.RELATORIOS.Profissional.DeclaracoesReport
Imports TalroZo.RELATORIOS.Profissional.ListagensReport

Namespace Pessoal
    Partial Public Class ImpressoesService

#Region "Impressões - MAPA GERAL DOS SERVIÇOS"

#Region "Impressões - Vencimento"

        ''' <summary>
        ''' Returns a discount amount for one salary record in one of two ways, chosen by ADSE.
        ''' PKDesconto, Ano and Mes are used only on the ADSE path, and QuerySql only on the other.
        ''' </summary>
        Private Function GetValoresDesconto_ReciboVencimento(IDVencimento As Integer, QuerySql As String,
                                                             PKPessoal As Integer, ADSE As Boolean, PKDesconto As Integer,
                                                             Ano As Integer, Mes As Integer) As Double
            Dim utilVencimentosService = New UtilVencimentosService

            If (ADSE) Then
                ' The employee's discount value is divided by 100 and kept to five decimals so it
                ' can act as a rate, e.g. 3.5 becomes 0.035.
                Dim _DescADSE = UtilService.Arredonda((utilVencimentosService.DaValorDoDescontoFuncionario(PKPessoal, PKDesconto, Ano, Mes) / 100), 5)
                ' Sums the Valor of this record's abono lines whose rubric TipoAbono is 3 or 33,
                ' joining abonos to their rubric through Fk_Abono.
                Dim ds As DataSet = DB.Select(New Aggregate(DALPESSOAL.VencimentosAbono.ValorColumn, "Valor", AggregateFunction.Sum)).From(DALPESSOAL.VencimentosAbono.Schema).InnerJoin(DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn, DALPESSOAL.VencimentosAbono.Fk_AbonoColumn).Where(DALPESSOAL.VencimentosAbono.Columns.Fk_Vencimento).IsEqualTo(IDVencimento).And(DALPESSOAL.TabelaRubrica.Columns.TipoAbono).In(3, 33).ExecuteDataSet()

                If (ds.Tables(0).Rows.Count > 0) Then
                    Dim dblValorA As Double = DataRows.Try(ds.Tables(0).Rows(0), "Valor", 0.0R)
                    ' Worked example: an abono sum of 1000 with a rate of 0.035 gives 35.00.
                    Return UtilService.Arredonda(dblValorA * _DescADSE, 2)
                Else
                    ' Nothing in a function returning Double yields 0.
                    Return Nothing
                End If
            Else
                Dim _utilService = New GLOBAL_.UtilService
                Dim ds As DataSet = New DataSet
                ' QuerySql is a caller-supplied template that FormatWith fills with IDVencimento
                ' before it runs on the Pessoal connection.
                ds.Tables.Add(SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, QuerySql.FormatWith(IDVencimento), SQL.EmptyParam))

                Dim total As Double = 0
                For Each dr As DataRow In ds.Tables(0).Rows
                    ' Each returned row adds both its TotalFerias and its TotalNatal, and a
                    ' missing value counts as 0.
                    total = total + DataRows.Try(dr, "TotalFerias", 0.0R) + DataRows.Try(dr, "TotalNatal", 0.0R)
                Next

                Return UtilService.Arredonda(total, 2)
            End If
        End Function

        ''' <summary>
        ''' Same computation as the ADSE branch of GetValoresDesconto_ReciboVencimento, except that
        ''' only rubrics with TipoAbono 3 are summed here.
        ''' </summary>
        Private Function GetDescontoADSE_ReciboVencimento(IDVencimento As Integer, PKPessoal As Integer, PKDesconto As Integer,
                                                             Ano As Integer, Mes As Integer) As Double
            Dim utilVencimentosService = New UtilVencimentosService

            Dim _DescADSE = UtilService.Arredonda((utilVencimentosService.DaValorDoDescontoFuncionario(PKPessoal, PKDesconto, Ano, Mes) / 100), 5)
            Dim ds As DataSet = DB.Select(New Aggregate(DALPESSOAL.VencimentosAbono.ValorColumn, "Valor", AggregateFunction.Sum)).From(DALPESSOAL.VencimentosAbono.Schema).InnerJoin(DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn, DALPESSOAL.VencimentosAbono.Fk_AbonoColumn).Where(DALPESSOAL.VencimentosAbono.Columns.Fk_Vencimento).IsEqualTo(IDVencimento).And(DALPESSOAL.TabelaRubrica.Columns.TipoAbono).IsEqualTo(3).ExecuteDataSet()

            If (ds.Tables(0).Rows.Count > 0) Then
                Dim dblValorA As Double = DataRows.Try(ds.Tables(0).Rows(0), "Valor", 0.0R)
                Return UtilService.Arredonda(dblValorA * _DescADSE, 2)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Appends receipt lines to DT and, when it has any, adds a decorated copy to L. Earnings
        ''' and discounts are paired by position: earning i shares a line with LDescSFN(i), and any
        ''' further discounts get lines of their own with an empty designation and a value of 0.
        ''' DT's columns must match the 17 values added per row, and it needs a TotalReceber column.
        ''' </summary>
        Private Sub GenerateReciboVencimento_SFN(DSAbonos As DataSet, PKVencimento As Integer, LDescSFN As List(Of DataRow), DT As DataTable, L As List(Of DataTable), Nome As String, NIF As String, Indice As String, VBase As Double, Processo As Integer, Horario As Double, VencimentoHorario As Double, CategoriaProf As String, NIB As String, SituacaoFiscal As String, TxIRS As String, NomeMes As String, NovoIRS2023 As Boolean, TxIRSLimiteMensal As String, NovoIRS2024 As Boolean)
            Dim utilService = New GLOBAL_.UtilService
            ' Index into LDescSFN shared by both loops, so the second loop continues exactly where
            ' the pairing stopped.
            Dim PosDesc = 0
            Dim totalProventos As Double = 0.0
            Dim totalDescontos As Double = 0.0
            Dim totalReceber As Double
            Dim FF As String = ""

            Dim findPKVencList() As Data.DataRow
            ' Only earnings rows of this salary record take part, read from the first table of
            ' DSAbonos.
            findPKVencList = DSAbonos.Tables(0).Select("PK_Vencimento = " & PKVencimento & "")

            ' HCYGALT-329 - correspondencia entre os proventos e as descrões em SFN
            ' Lista de proventos
            For i As Integer = 0 To findPKVencList.Length - 1
                Dim dr As DataRow = findPKVencList(i)

                Dim UNA As String = ""
                Dim Desconto As Double = 0.0
                Dim Designacao As String = DataRows.Try(dr, "Designacao", "")
                Dim Valor As Double = DataRows.Try(dr, "Valor", 0.0)

                ' Reassigned on every earnings row, so the label copied later into DT2 comes from
                ' the last row processed, and "FF0" is used when the source is missing.
                FF = "FF" + DataRows.Try(dr, "FonteFinanciamento", "0")

                ' When there are fewer discounts than earnings, the later earnings lines carry an
                ' empty description and a discount of 0.
                If (LDescSFN.Count > PosDesc) Then
                    If (Not LDescSFN(PosDesc).Item("Desconto") Is DBNull.Value) Then
                        UNA = LDescSFN(PosDesc).Item("Desconto")
                    End If

                    If (Not LDescSFN(PosDesc).Item("Valor") Is DBNull.Value) Then
                        Desconto = LDescSFN(PosDesc).Item("Valor")
                    End If
                End If

                ' Advances even when no discount was available, so after the loop PosDesc equals
                ' the number of earnings lines.
                PosDesc = PosDesc + 1

                totalProventos = totalProventos + Valor
                totalDescontos = totalDescontos + Desconto

                ' With the new IRS flag set, the IRS line shows the effective rate. The monthly
                ' limit is added as well unless NovoIRS2024 is also set.
                If (NovoIRS2023) Then
                    If (UNA = "IRS") Then
                        If (NovoIRS2024) Then
                            UNA = UNA + " (Efet. " + TxIRS + ")"
                        Else
                            UNA = UNA + " (Efet. " + TxIRS + " / Limite " + TxIRSLimiteMensal + ")"
                        End If
                    End If
                End If

                DT.Rows.Add(Nome, NIF, Indice, VBase, Designacao, Valor, UNA, Desconto, 0, "", Processo, Horario, VencimentoHorario, CategoriaProf, NIB, SituacaoFiscal, TxIRS)
            Next

            ' Lista de descontos remanescentes
            For i As Integer = PosDesc To LDescSFN.Count - 1
                Dim UNA As String = ""
                Dim Desconto As Double = 0.0

                If (Not LDescSFN(i).Item("Desconto") Is DBNull.Value) Then
                    UNA = LDescSFN(i).Item("Desconto")
                End If

                If (Not LDescSFN(i).Item("Valor") Is DBNull.Value) Then
                    Desconto = LDescSFN(i).Item("Valor")
                End If

                totalDescontos = totalDescontos + Desconto

                If (NovoIRS2023) Then
                    If (UNA = "IRS") Then
                        If (NovoIRS2024) Then
                            UNA = UNA + " (Efet. " + TxIRS + ")"
                        Else
                            UNA = UNA + " (Efet. " + TxIRS + " / Limite " + TxIRSLimiteMensal + ")"
                        End If
                    End If
                End If

                DT.Rows.Add(Nome, NIF, Indice, VBase, "", 0, UNA, Desconto, 0, "", Processo, Horario, VencimentoHorario, CategoriaProf, NIB, SituacaoFiscal, TxIRS)
            Next


            ' Worked example: earnings of 1200 and 50 against discounts of 150, 132 and 42 give
            ' three lines and a total of 1250 - 324 = 926.00.
            totalReceber = UtilService.Arredonda(totalProventos - totalDescontos, 2)

            ' A negative net amount is shown as 0.
            If (totalReceber < 0.0) Then
                totalReceber = 0.0
            End If

            ' Writes the net amount into every row currently in DT, not only the rows added by
            ' this call.
            For Each dr As DataRow In DT.Rows
                dr("TotalReceber") = totalReceber

                dr.AcceptChanges()
            Next


            ' With no earnings and no discounts, nothing is added to L.
            If (DT.Rows.Count = 0) Then
                Return
            End If

            ' The bounds are read once, so the table is padded to at least four rows. For example,
            ' one row gets three blank filler rows, while four or more rows get none.
            For _l As Integer = DT.Rows.Count To 3
                DT.Rows.Add(Nome, NIF, Indice, VBase, "", 0, "", 0, 0, "", Processo, Horario, VencimentoHorario, CategoriaProf, NIB, SituacaoFiscal, TxIRS)
            Next

            Dim DT2 As DataTable

            DT2 = New DataTable
            ' DT2 is a copy, so the MesTexto and FF columns are added only to the table handed to
            ' L and DT keeps its original schema.
            DT2 = DT.Copy

            DT2.Columns.Add("MesTexto", GetType(String))
            DT2.Columns.Add("FF", GetType(String))

            For Each dr As DataRow In DT2.Rows
                dr("MesTexto") = NomeMes
                dr("FF") = FF
            Next

            DT2.AcceptChanges()

            L.Add(DT2)
        End Sub

        ''' <summary>
        ''' Splits one discount row rs. A non-zero ValorDesconto becomes the SFN part, and any
        ''' positive remainder stays in rs for LDesc. A zero ValorDesconto sends rs to LDesc
        ''' unchanged.
        ''' </summary>
        Private Sub UpdateDescontos_ReciboVencimento(ValorDesconto As Double, DTDescontosSFN As DataTable, rs As DataRow, LDesc As List(Of DataRow), LDescSFN As List(Of DataRow))
            If (ValorDesconto <> 0.0) Then
                ' DTDescontosSFN must hold a row with the same PK_VencimentoDesconto, since the
                ' first match is taken with dr(0).
                Dim dr = DTDescontosSFN.Select("PK_VencimentoDesconto = " & DataRows.Try(rs, "PK_VencimentoDesconto") & "")

                Dim linhaDesconto As DataRow = dr(0)
                ' The matched row is changed in place and then listed, so LDescSFN refers to that
                ' same row.
                linhaDesconto("Valor") = ValorDesconto

                LDescSFN.Add(linhaDesconto)

                Dim _v = DataRows.Try(rs, "Valor", 0.0)

                ' Worked example: a Valor of 100 with ValorDesconto 30 lists the SFN row at 30 and
                ' rewrites rs to 70 in LDesc. With ValorDesconto 100 or more, rs is not added to
                ' LDesc at all.
                If (_v - ValorDesconto > 0.0) Then
                    rs("Valor") = UtilService.Arredonda(_v - ValorDesconto, 2)
                    LDesc.Add(rs)
                End If
            Else
                LDesc.Add(rs)
            End If
        End Sub

#End Region

#Region "Impressões - MAPAS DE FICHEIROS PARA BANCOS"

        ''' <summary>
        ''' Returns one table per bank found for the month's salary file, followed by a final totals
        ''' table with one row per bank. A non-zero FF restricts the rows to that financing source
        ''' and uses the matching per-source amount.
        ''' </summary>
        Public Function ImprimirMapa033(IDEscola As Integer, Ano As Integer, Mes As Integer, FF As Integer) As List(Of DataTable)
            Dim dt_033 As DataTable = New DataTable
            Dim ldt_033 As New List(Of DataTable)

            ' Caches the code-to-label pairs. Its keys also decide which per-bank tables are
            ' produced later, so a code with no match in Bp_Banco gets an empty bank name and
            ' appears in no per-bank table or total.
            Dim dictBancos As New Dictionary(Of String, String)

            Dim _utilService As New GLOBAL_.UtilService

            Dim _bancoService As New BancosService

            dt_033.Columns.Add("NomeBanco", GetType(String))
            dt_033.Columns.Add("NomeFuncionario", GetType(String))
            dt_033.Columns.Add("NumeroConta", GetType(String))
            dt_033.Columns.Add("Importancia", GetType(Double))
            dt_033.Columns.Add("FF111", GetType(Boolean))
            dt_033.Columns.Add("FF123", GetType(Boolean))
            dt_033.Columns.Add("FF242", GetType(Boolean))
            dt_033.Columns.Add("CodBanco", GetType(String))

            dt_033.AcceptChanges()

            Dim dt_033_totais As New DataTable
            ' Clone copies only the schema, giving the totals table the same eight columns.
            dt_033_totais = dt_033.Clone()

            Dim dsBancos As DataSet = DB.Select().From(Bp_Banco.Schema).ExecuteDataSet()

            Dim dadosFichBanco As DTOFicheiroBanco = _bancoService.DaFicheiroBanco(IDEscola, Ano, Mes, True, _bancoService.DaListaBancos(), "")

            For Each rs As DTOLinhaFicheiroBanco In dadosFichBanco.Lista_Vencimentos

                ' Fonte_Financiamento is matched as text, so an employee whose sources include the
                ' requested code is kept.
                If (FF <> 0 AndAlso Not rs.Fonte_Financiamento.Contains(CStr(FF))) Then
                    Continue For
                End If

                Dim banco As String = ""

                Dim valor = rs.Valor_Receber

                If (FF <> 0) Then
                    ' The cases are evaluated at run time against the codes FFService returns for
                    ' the year, or 242. The first match picks which per-source amount replaces
                    ' Valor_Receber.
                    Select Case FF
                        Case FFService.GetFF_111(Ano, "")
                            valor = rs.Valor_111Receber

                        Case FFService.GetFF_123(Ano, Mes, "")
                            valor = rs.Valor_123Receber

                        Case 242, FFService.GetFF_243(Ano, "")
                            valor = rs.Valor_242Receber

                    End Select
                End If

                ' Employees with nothing to receive in the chosen scope are skipped.
                If (valor <= 0.0) Then
                    Continue For
                End If

                Dim codBanco As String = ""

                ' The bank code comes from the first four characters of the NIB when it is longer
                ' than four. Otherwise it comes from characters 5 to 8 of an IBAN longer than
                ' eight, for example "XX00ABCD..." gives "ABCD". An IBAN starting with "LT" and
                ' exactly 20 characters long gets a fixed code instead.
                If (Len(rs.NIB_Funcionario) > 4) Then
                    codBanco = Mid(Trim(rs.NIB_Funcionario), 1, 4)
                ElseIf (Len(rs._IBANFuncionario) > 8) Then
                    If rs._IBANFuncionario.StartsWith("LT") AndAlso Len(rs._IBANFuncionario) = 20 Then
                        codBanco = "3250"
                    Else
                        codBanco = Mid(Trim(rs._IBANFuncionario), 5, 4)
                    End If
                End If

                If (dictBancos.ContainsKey(codBanco)) Then
                    banco = dictBancos(codBanco)
                Else
                    ' The bank table is searched only on the first sighting of a code, and the
                    ' label takes the form "code - Designacao".
                    Dim findBanco() As Data.DataRow
                    findBanco = dsBancos.Tables(0).Select("Codigo = '" + codBanco + "'")

                    For z As Integer = 0 To findBanco.Length - 1
                        Dim c As DataRow = findBanco(z)

                        If Not dictBancos.ContainsKey(codBanco) Then
                            banco = codBanco + " - " + c.Item("Designacao")
                            dictBancos.Add(codBanco, banco)
                            Exit For
                        End If
                    Next
                End If

                Dim ff111 As Boolean = False
                Dim ff123 As Boolean = False
                Dim ff242 As Boolean = False

                ' The three flags record every source the employee belongs to, independently of
                ' the FF filter above.
                If (rs.Fonte_Financiamento.Contains(CStr(FFService.GetFF_111(Ano, "")))) Then
                    ff111 = True
                End If

                If (rs.Fonte_Financiamento.Contains(CStr(FFService.GetFF_123(Ano, Mes, "")))) Then
                    ff123 = True
                End If

                If (rs.Fonte_Financiamento.Contains(CStr(UtilVencimentosService.GetFF242(Ano)))) Then
                    ff242 = True
                End If

                ' From 2023 on, the account column prefers the IBAN over the NIB, and earlier
                ' years prefer the NIB.
                If Ano >= 2023 Then
                    dt_033.Rows.Add(banco, rs.Nome_Funcionario, IIf(Len(rs._IBANFuncionario) > 4, rs._IBANFuncionario, rs.NIB_Funcionario), valor, ff111, ff123, ff242, codBanco)
                Else
                    dt_033.Rows.Add(banco, rs.Nome_Funcionario, IIf(Len(rs.NIB_Funcionario) > 4, rs.NIB_Funcionario, rs._IBANFuncionario), valor, ff111, ff123, ff242, codBanco)

                End If
            Next


            For Each key As String In dictBancos.Keys
                Dim dtPreenchida As New DataTable

                dtPreenchida = dt_033.Clone

                dtPreenchida.Clear()

                Dim valorBanco As Double = 0.0

                ' The per-bank rows are picked by the CodBanco stored on each row, the same code
                ' that keyed the dictionary.
                Dim LinhasBanco() As DataRow = dt_033.Select("CodBanco = '" & key & "'")

                For Each rs As DataRow In LinhasBanco
                    Dim NumeroConta As String = DataRows.Try(rs, "NumeroConta", "")

                    valorBanco = valorBanco + DataRows.Try(rs, "Importancia", 0.0)

                    dtPreenchida.Rows.Add(DataRows.Try(rs, "NomeFuncionario", ""), dictBancos(key), NumeroConta, UtilService.Arredonda(DataRows.Try(rs, "Importancia", 0.0), 2), rs("FF111"), rs("FF123"), rs("FF242"))
                Next

                ldt_033.Add(dtPreenchida)
                ' The totals row carries the bank label, the rounded sum for that bank and false
                ' flags.
                dt_033_totais.Rows.Add(dictBancos(key), "", "", UtilService.Arredonda(valorBanco, 2), 0, 0, 0, key)
            Next

            ' The totals table always comes last, after one table per cached bank.
            ldt_033.Add(dt_033_totais)

            Return ldt_033
        End Function

        ''' <summary>
        ''' A multi-currency version of ImprimirMapa033. It has no financing-source filter or
        ''' CodBanco column, and each per-bank table is found by scanning every row again for each
        ''' bank key.
        ''' </summary>
        Public Function ImprimirMapa033MultiMoeda(IDEscola As Integer, Ano As Integer, Mes As Integer, Moeda As String) As List(Of DataTable)
            Dim dt_033 As DataTable = New DataTable
            Dim ldt_033 As New List(Of DataTable)

            Dim dictBancos As New Dictionary(Of String, String)

            Dim _utilService As New GLOBAL_.UtilService

            Dim _vencimentoMultiMoedaService As New VencimentoMultiMoedaService

            Dim _bancoService As New BancosService

            dt_033.Columns.Add("NomeBanco", GetType(String))
            dt_033.Columns.Add("NomeFuncionario", GetType(String))
            dt_033.Columns.Add("NumeroConta", GetType(String))
            dt_033.Columns.Add("Importancia", GetType(Double))
            dt_033.Columns.Add("FF111", GetType(Boolean))
            dt_033.Columns.Add("FF123", GetType(Boolean))
            dt_033.Columns.Add("FF242", GetType(Boolean))

            dt_033.AcceptChanges()

            Dim dt_033_totais As New DataTable
            dt_033_totais = dt_033.Clone()

            Dim dsBancos As DataSet = DB.Select().From(Bp_Banco.Schema).ExecuteDataSet()

            ' For "MT", three banks are seeded under fixed keys with plain names, so they are
            ' grouped by the employee's BIC/SWIFT value instead of a looked-up code.
            If Moeda = "MT" Then
                dictBancos.Add("-99991", "BIM")
                dictBancos.Add("-99992", "BIM-I")
                dictBancos.Add("-99993", "BCI")
            End If

            Dim dadosFichBanco As DTOFicheiroBancoMultiMoeda = _vencimentoMultiMoedaService.GetFicheiroBanco(IDEscola, Ano, Mes, True, _bancoService.DaListaBancos(), Moeda, "")

            ' HCYGALT-1588 - Alteração das condições de validação e percorrimento da Lista para que leve apenas os vencimentos com valor superior a 0 e de cada uma das moedas 
            ' HCYGALT-1658 - Correção da ordem das validações
            For Each rs As DTOLinhaFicheiroBancoMultiMoeda In dadosFichBanco._ListaVencimentos.Where(Function(x) ((x._Moeda = Moeda) Or (String.IsNullOrEmpty(x._Moeda) = True) Or String.IsNullOrWhiteSpace(x._Moeda) = True) And x._ValorReceber > 0)
                Dim banco As String = ""

                Dim valor = rs._ValorReceber

                If (valor <= 0.0) Then
                    Continue For
                End If

                Dim codBanco As String = ""

                ' Characters 5 to 8 of an IBAN longer than eight give the default code, and an
                ' empty code is used otherwise.
                If (Len(rs._IBANFuncionario) > 8) Then
                    codBanco = Mid(Trim(rs._IBANFuncionario), 5, 4)
                End If

                ' A BIC/SWIFT value equal to one of the seeded names overrides the code taken from
                ' the IBAN.
                Select Case rs._BICSWIFTFuncionario
                    Case "BIM"
                        codBanco = "-99991"
                    Case "BIM-I"
                        codBanco = "-99992"
                    Case "BCI"
                        codBanco = "-99993"
                End Select

                If (dictBancos.ContainsKey(codBanco)) Then
                    banco = dictBancos(codBanco)
                Else
                    Dim findBanco() As Data.DataRow
                    findBanco = dsBancos.Tables(0).Select("Codigo = '" + codBanco + "'")

                    For z As Integer = 0 To findBanco.Length - 1
                        Dim c As DataRow = findBanco(z)

                        If Not dictBancos.ContainsKey(codBanco) Then
                            banco = codBanco + " - " + c.Item("Designacao")
                            dictBancos.Add(codBanco, banco)
                            Exit For
                        End If
                    Next
                End If

                ' The flag columns are always 0 here.
                dt_033.Rows.Add(banco, rs._NomeFuncionario, rs._IBANFuncionario, valor, 0, 0, 0)

            Next


            For Each key As String In dictBancos.Keys
                Dim dtPreenchida As New DataTable

                dtPreenchida = dt_033.Clone

                dtPreenchida.Clear()

                Dim valorBanco As Double = 0.0

                ' Every row is tested against each key, so the work grows with banks times
                ' employees.
                For Each rs As DataRow In dt_033.Rows
                    Dim NumeroConta As String = DataRows.Try(rs, "NumeroConta", "")

                    Dim NomeBanco = DataRows.Try(rs, "NomeBanco", "")


                    ' Seeded banks are matched by the plain name stored as NomeBanco. Any other
                    ' bank is matched by the code read back from the account: characters 5 to 8
                    ' of the IBAN, as when the code was taken.
                    Select Case key
                        Case "-99991"
                            If (NomeBanco = "BIM") Then
                                valorBanco = valorBanco + DataRows.Try(rs, "Importancia", 0.0)

                                dtPreenchida.Rows.Add(DataRows.Try(rs, "NomeFuncionario", ""), dictBancos(key), NumeroConta, UtilService.Arredonda(DataRows.Try(rs, "Importancia", 0.0), 2), 0, 0, 0)
                            End If

                        Case "-99992"
                            If (NomeBanco = "BIM-I") Then
                                valorBanco = valorBanco + DataRows.Try(rs, "Importancia", 0.0)

                                dtPreenchida.Rows.Add(DataRows.Try(rs, "NomeFuncionario", ""), dictBancos(key), NumeroConta, UtilService.Arredonda(DataRows.Try(rs, "Importancia", 0.0), 2), 0, 0, 0)
                            End If

                        Case "-99993"
                            If (NomeBanco = "BCI") Then
                                valorBanco = valorBanco + DataRows.Try(rs, "Importancia", 0.0)

                                dtPreenchida.Rows.Add(DataRows.Try(rs, "NomeFuncionario", ""), dictBancos(key), NumeroConta, UtilService.Arredonda(DataRows.Try(rs, "Importancia", 0.0), 2), 0, 0, 0)
                            End If

                        Case Else
                            If (NumeroConta.Contains("PT50")) Then
                                If (Mid(Trim(NumeroConta), 5, 4) = key) Then
                                    valorBanco = valorBanco + DataRows.Try(rs, "Importancia", 0.0)

                                    dtPreenchida.Rows.Add(DataRows.Try(rs, "NomeFuncionario", ""), dictBancos(key), NumeroConta, UtilService.Arredonda(DataRows.Try(rs, "Importancia", 0.0), 2), 0, 0, 0)
                                End If
                            Else
                                If (Mid(Trim(NumeroConta), 5, 4) = key) Then
                                    valorBanco = valorBanco + DataRows.Try(rs, "Importancia", 0.0)

                                    dtPreenchida.Rows.Add(DataRows.Try(rs, "NomeFuncionario", ""), dictBancos(key), NumeroConta, UtilService.Arredonda(DataRows.Try(rs, "Importancia", 0.0), 2), 0, 0, 0)
                                End If
                            End If

                    End Select

                Next

                ldt_033.Add(dtPreenchida)
                ' Only the first four columns are filled in the totals row, and the flag columns
                ' are left unset.
                dt_033_totais.Rows.Add(dictBancos(key), "", "", UtilService.Arredonda(valorBanco, 2))
            Next

            ' As in ImprimirMapa033, the totals table follows the per-bank tables.
            ldt_033.Add(dt_033_totais)

            Return ldt_033
        End Function

#End Region

#End Region

    End Class

End Namespace
