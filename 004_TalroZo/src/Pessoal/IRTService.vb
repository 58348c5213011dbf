' Reads IRT tax brackets and builds per-person lines for the Angola IRS file. GetTabelaIRT and
' GetTaxaIRT_PeloEscalao read the TabelaIRT table for one civil year and skip rows that have
' DeletedOn set. CalculaValoresFicheiroIRS_Angola queries salary records joined to staff and
' groups them by person. It sums each person's amounts and returns one DTOLinhaFicheiroIRS per
' person whose totals are not all zero. The methods share no state, and each call creates its own
' helper services and runs its own query.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports TalroZo.DALDTOs

Namespace Pessoal

    Public Class IRTService

#Region "Get"

        ''' <summary>
        ''' Returns every undeleted bracket for the given AnoCivil, or an empty list when the year
        ''' has none.
        ''' </summary>
        Public Function GetTabelaIRT(Ano As Int32) As List(Of DALDTOsPESSOAL.DTOTabelaIRT)
            Dim lstTabelaIRT As New List(Of DALDTOsPESSOAL.DTOTabelaIRT)

            Dim strSQL As String = "SELECT * "
            strSQL &= "FROM " & Tables.TabelaIRT & " "
            strSQL &= "WHERE (" & TabelaIRT.AnoCivilColumn.QualifiedName & " = @Ano) AND (" & TabelaIRT.DeletedOnColumn.QualifiedName & " IS NULL) "
            Dim TabelaIRTRows As DataTable = SQL.Q(BdItem.PESSOAL, strSQL, SQL.Parameter("Ano", Ano))

            For Each DR As DataRow In TabelaIRTRows.Rows
                ' The DTO arguments follow the column order key, bracket, lower limit, upper
                ' limit, parcel type, parcel value, rate, excess type and excess value. The second
                ' argument of each DataRows.Try call is the value used for that field.
                lstTabelaIRT.Add(New DALDTOsPESSOAL.DTOTabelaIRT(DataRows.Try(DR, TabelaIRT.Columns.Pk_Irt, 0), DataRows.Try(DR, TabelaIRT.Columns.Escalao, ""), DataRows.Try(DR, TabelaIRT.Columns.LimiteDe, 0.0), DataRows.Try(DR, TabelaIRT.Columns.LimiteAte, 0.0), DataRows.Try(DR, TabelaIRT.Columns.TipoParcela, ""), DataRows.Try(DR, TabelaIRT.Columns.ValorParcela, 0.0), DataRows.Try(DR, TabelaIRT.Columns.Taxa, 0.0), DataRows.Try(DR, TabelaIRT.Columns.TipoExcesso, ""), DataRows.Try(DR, TabelaIRT.Columns.ValorExcesso, 0.0)))
            Next

            Return lstTabelaIRT
        End Function

        ''' <summary>
        ''' Passing Mes = 0 drops the month filter and FF = 0 drops the funding-source filter. Only
        ''' records whose TipoProcessamentoAngola equals the MultimoedaPT description are read.
        ''' </summary>
        Public Function CalculaValoresFicheiroIRS_Angola(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer) As List(Of DTOLinhaFicheiroIRS)
            Dim vencsService As New UtilVencimentosService
            Dim lstLinhas As New List(Of DTOLinhaFicheiroIRS)

            Dim _utilService = New GLOBAL_.UtilService
            Dim _pessoalService As New PessoalService
            Dim _vencimentosAngolaService As New VencimentosAngolaService
            Dim MeseAProcessar = ""
            ' The month is expanded by GetMesParaProcessamentoExtra, and its text is wrapped in
            ' parentheses so it can be concatenated straight into the IN clause below rather than
            ' bound as a parameter.
            If Not Mes = 0 Then
                MeseAProcessar = "(" & CStr(_vencimentosAngolaService.GetMesParaProcessamentoExtra(Mes)) & ")"
            End If
            ' VencimentoHorario is aliased as ValorTributavelCorrenteAno. The other three amount
            ' columns are the constant 0.0, so the later sums of prior-year taxable value and of
            ' both discounts stay 0 for every row.
            Dim strSQL As String = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.FonteFinanciamento, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, Vencimento.VencimentoHorarioColumn.QualifiedName & " AS " & "ValorTributavelCorrenteAno ",
                                "0.0 AS " & "ValorTributavelAnosAnteriores ", "0.0 AS " & "DescontoAnosAnteriores ", "0.0 AS " & "DescontoCorrenteAno ").
                                From(Vencimento.Schema).
                                InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).BuildSqlStatement
            ' The WHERE text is appended after BuildSqlStatement, so it must start with a
            ' space-separated clause. @FF is always bound in the query call even when this clause
            ' is left out.
            strSQL &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.TipoProcessamentoAngola & " = @TipoProc) "
            If Not Mes = 0 Then strSQL &= "AND (" & Vencimento.Columns.Mes & " IN " & MeseAProcessar & ") "
            If FF <> 0 Then strSQL &= "AND (" & Vencimento.Columns.FonteFinanciamento & " = @FF) "
            ' The rows come back sorted by staff name.
            strSQL &= "Order BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName

            ' This query uses the Pessoal provider connection string, whereas the other methods
            ' here use BdItem.PESSOAL.
            Dim TabelaVencimentosPessoal As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("FF", FF), SQL.Parameter("TipoProc", PessoalAngolaService.TipoVencimentoMultimoeda.MultimoedaPT.GetDescription))
            'Adiciona à lista apenas as pessoas que tiveram vencimentos processados
            Dim DicPessoal As New Dictionary(Of Int32, List(Of String))
            ' Builds one entry per FK_Pessoal from the first row seen, holding Numproc, Nome and
            ' CF in that order. A null CF becomes an empty string, so index 2 is never DBNull.
            For Each DR As DataRow In TabelaVencimentosPessoal.Rows
                If Not DicPessoal.ContainsKey(CInt(DR("FK_Pessoal"))) Then
                    Dim vals As New List(Of String)
                    Dim CF As String = ""
                    If Not DR("CF") Is DBNull.Value Then CF = CStr(DR("CF"))
                    vals.Add(CStr(DR("Numproc")))
                    vals.Add(CStr(DR("Nome")))
                    vals.Add(CF)
                    DicPessoal.Add(CInt(DR("FK_Pessoal")), vals)
                End If
            Next
            ' Maps staff keys to an exemption code, which replaces the default retention code
            ' "A15" below unless the code is blank.
            Dim DicPessoalIsentaIRS As Dictionary(Of Int32, String) = _pessoalService.GetListaPessoalIsentoIRS()
            'Calcula os decritivos de cada Pessoal
            For Each KeyDic As Int32 In DicPessoal.Keys
                Dim IDVencs As New List(Of Int32)
                Dim ValorTributavelCorrenteAno As Double = 0
                Dim ValorTributavelAnosAnteriores As Double = 0
                Dim DescontosCorrenteAno As Double = 0 'Inclui os anos anteriores
                Dim DescontoAnosAnteriores As Double = 0
                Dim TaxaDeduzida As Double = 0
                Dim ValorAcrescentar As Double = 0
                Dim DuodecimosADeduzir As Double = 0
                Dim VencimentoDescontarIRS As Double = 0
                Dim VencimentoSubsAlimentacaoADeduzir As Double = 0
                Dim VencimentoSubsFeriasADeduzir As Double = 0
                Dim VencimentoSubsNataldeduzir As Double = 0
                Dim ValorBrutodeduzir As Double = 0
                Dim VencimentoAcrescentarSSocialTrab As Double = 0
                Dim ValorLiquidoAuferido As Double = 0
                Dim EstimativaRendAno As Double = 0
                Dim ValorBrutoMensal As Double = 0

                ' The filter text is built from the integer key, so only this person's rows are
                ' summed. For example, two rows with VencimentoHorario 100.5 and 200 give
                ' ValorTributavelCorrenteAno = 300.5. Each row's DescontoAnosAnteriores is added
                ' both to DescontoAnosAnteriores and to DescontosCorrenteAno.
                For Each dr As DataRow In TabelaVencimentosPessoal.Select("Fk_Pessoal = " & KeyDic)
                    Dim ValorDesconto = _utilService.TryGetValue(dr("DescontoAnosAnteriores"), 0.0)
                    DescontoAnosAnteriores += ValorDesconto
                    ValorTributavelAnosAnteriores += _utilService.TryGetValue(dr("ValorTributavelAnosAnteriores"), 0.0)
                    ValorTributavelCorrenteAno += _utilService.TryGetValue(dr("ValorTributavelCorrenteAno"), 0.0)
                    'IRS a reter
                    DescontosCorrenteAno += _utilService.TryGetValue(dr("DescontoCorrenteAno"), 0.0) + ValorDesconto
                    IDVencs.Add(dr.Try("PK_Vencimento", 0))
                Next
                ' This variable and the column variables declared after it keep their initial
                ' values, because nothing later in the method assigns them. They reach the DTO as
                ' zeros, "A15" or "E".
                Dim SegurancaSocialColab As Integer = 0 'Colunas 10 e 11
                Dim NumMesesAdeduzirSegSocColab As Integer = 0 '10
                Dim VencCortarSeguranSocialColab As Double = 0 '11
                Dim ReducaoalinhambaseTributavel As Double = 0
                Dim TaxaSobreAnosAnteriores As String = "A15" 'Taxa de retenção de IRS sobre os anos anteriores
                ' Keys absent from the exemption map, or mapped to whitespace, keep "A15".
                If DicPessoalIsentaIRS.ContainsKey(KeyDic) Then
                    If Trim(DicPessoalIsentaIRS(KeyDic)) = "" Then
                        TaxaSobreAnosAnteriores = "A15"
                    Else
                        TaxaSobreAnosAnteriores = DicPessoalIsentaIRS(KeyDic) 'IsentoIRS (Coluna 13)
                    End If
                End If
                Dim CodigoRubrica As String = "E"
                Dim IrsdeduzirCorrenteAno As Double = 0 'Irsdeduzir (colunas 15 e 17)
                Dim VencimentoExtraCorrAno As Double = 0 'IRSSDeduzirExtra (column 18)
                Dim VencimentosExtraIRS As Double = 0 'Não é calculado para angola
                Dim DuoducimoExtraACorrer As Double = 0 'DuodecimosacorrerExtra (column 20)
                Dim ValorSalarioBrutoExtra As Double = 0 '(column 21)
                Dim PercentagemPagExtra As Double = 0 'Não é calculada para angola
                Dim ValorDeduzirDuodExtra As Double = 0 'ValorADeduzirDuodecimoExtra
                Dim ValorIRSDevidoExtra As Double = 0 'Não é calculada para angola
                Dim ValorAcrescentarSSocialTrab As Double = 0 ' ValorAcrescSegSocTrab (column 28)
                Dim ValSalarioBrutoExtResid As Double = 0 '(column 29)
                Dim RendimentoCatB As Double = 0
                Dim RegularyTC As Double = 0 'Column 36
                Dim ValorRetencaoMensal As Double = 0 'column 37
                Dim VencimentoRetencaoCatB As Double = 0 'Column 38 
                Dim TaxadeRetencao As Double = 0 'Column 39
                Dim VencimentoSSBaseTrib As Double = 0 'Column 32
                Dim ValorIRSDevido As Double = 0 'Coluna 34
                Dim VencimentoendimentoCatB As Double = 0 'Column 33
                Dim TaxaIRTDevida As Double = 0
                ' VencimentoDescontarIRS and VencimentoSubsAlimentacaoADeduzir are still 0 here. A
                ' line is therefore added only when the prior-year taxable sum, the current-year
                ' taxable sum or the discount sum is non-zero.
                If Not (ValorTributavelAnosAnteriores = 0 And ValorTributavelCorrenteAno = 0 And DescontosCorrenteAno = 0 And VencimentoDescontarIRS = 0) OrElse VencimentoSubsAlimentacaoADeduzir <> 0 Then
                    ' Amounts are rounded to two decimals with Arredonda, except
                    ' DescontosCorrenteAno, which goes through CInt. CInt rounds halves to even,
                    ' so 12.5 becomes 12 and 13.5 becomes 14. The name, number and CF come from
                    ' the DicPessoal entry at indexes 0 to 2.
                    lstLinhas.Add(New DTOLinhaFicheiroIRS(0, 0, KeyDic, CInt(DicPessoal(KeyDic)(0)), DicPessoal(KeyDic)(1), DicPessoal(KeyDic)(2), _utilService.Arredonda(ValorTributavelAnosAnteriores, 2), SegurancaSocialColab, _utilService.Arredonda(ValorTributavelCorrenteAno, 2), CInt(DescontosCorrenteAno), _utilService.Arredonda(VencimentoDescontarIRS, 2), _utilService.Arredonda(VencimentoSubsAlimentacaoADeduzir, 2), _utilService.Arredonda(VencimentoSSBaseTrib, 2), _utilService.Arredonda(VencimentoendimentoCatB, 2), _utilService.Arredonda(ValorIRSDevido, 2), VencCortarSeguranSocialColab, _utilService.Arredonda(TaxaIRTDevida, 2), TaxaSobreAnosAnteriores, CodigoRubrica, IrsdeduzirCorrenteAno, VencimentoExtraCorrAno, VencimentosExtraIRS, DuoducimoExtraACorrer, ValorSalarioBrutoExtra, PercentagemPagExtra, ValorDeduzirDuodExtra, ValorIRSDevidoExtra, ValorAcrescentarSSocialTrab, ValSalarioBrutoExtResid, RendimentoCatB, RegularyTC, ValorRetencaoMensal, VencimentoRetencaoCatB, TaxadeRetencao, False, 0, False))
                End If
            Next
            Return lstLinhas
        End Function

        ''' <summary>
        ''' Returns the Taxa of the undeleted bracket matching the year and bracket name, or 0 when
        ''' none matches.
        ''' </summary>
        Public Function GetTaxaIRT_PeloEscalao(Ano As Int32, Escalao As String) As Double
            Dim res As Double = 0
            Dim strSQL As String = "SELECT " & TabelaIRT.TaxaColumn.QualifiedName & " "
            strSQL &= "From " & Tables.TabelaIRT & " "
            strSQL &= "WHERE (DeletedOn IS NULL) AND (AnoCivil = @Ano) AND (Escalao = @Escalao) "
            Dim TabelaIRTRows As DataTable = SQL.Q(BdItem.PESSOAL, strSQL, SQL.Parameter("Ano", Ano), SQL.Parameter("Escalao", Escalao))
            ' If several rows match, the query sets no order, so whichever row comes back first
            ' supplies the rate.
            If TabelaIRTRows.Rows.Count > 0 Then res = TabelaIRTRows.Rows(0).Try("Taxa", 0.0)
            Return res
        End Function

#End Region

    End Class

End Namespace
