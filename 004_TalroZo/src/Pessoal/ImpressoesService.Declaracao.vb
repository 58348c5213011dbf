' Builds one twelve-month income and deductions table per worker for one school and year, and
' returns the tables keyed by a text label that carries each worker's identity. ImprimirMapa031
' runs its queries once for all requested workers. It then loops over each worker and each month,
' filters the query results in memory and sums the values into local accumulators. Each month's
' sums become one table row, in a fixed column order. The worker's name, tax number, address and
' postal code come from the first IRS row that has a name, or else from the worker's own record,
' and are folded into the key.
Imports InovarDal.DALAVA
Imports InovarDal.DALPESSOAL
Imports InovarDal.DALMISI

Imports MilaLia.Auxilio

Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Web

Imports TalroZo.GLOBAL_

Imports SubSonic
Imports Relatorios.Alunos.Classes

Imports Ionic.Zip

Imports System.Data.SqlClient
Imports ServiceStack.OrmLite
Imports MilaLia.Extensions

Namespace Pessoal

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Takes a school id, a year and a list of worker primary keys. Returns a dictionary whose
        ''' values each hold exactly one DataTable with twelve rows, one for each month from 1 to
        ''' 12, whether or not the month has any data.
        ''' </summary>
        Public Function ImprimirMapa031(IDEscola As Integer, Ano As Integer, ListaPKPessoal As List(Of Integer)) As Dictionary(Of String, List(Of DataTable))

            ' The key is "PK#Name#CF#Address PostalCode" and the value is that worker's list of
            ' tables. Both are filled at the end of the worker loop.
            Dim _res As New Dictionary(Of String, List(Of DataTable))

            Dim PService As New PessoalService
            Dim Util As New GLOBAL_.UtilService

            ' These TipoDesconto codes are left out of the DSDSES query, so rows with them never
            ' reach any of the deduction loops below.
            Dim ListTipoDescontoDeclaracao As New List(Of Integer)
            ListTipoDescontoDeclaracao.Add(3)
            ListTipoDescontoDeclaracao.Add(4)
            ListTipoDescontoDeclaracao.Add(5)
            ListTipoDescontoDeclaracao.Add(12)
            ListTipoDescontoDeclaracao.Add(33)
            ListTipoDescontoDeclaracao.Add(555)

            Dim ListPessoal As GalmelioDal.DALPESSOAL.PessoalCollection = New GalmelioDal.DALPESSOAL.PessoalCollection
            ' Loads the Pessoal records whose primary key is in ListaPKPessoal. Here they are used
            ' only to build the postal-code lookup list.
            ListPessoal = GalmelioDal.DALPESSOAL.DB.Select.From(GalmelioDal.DALPESSOAL.Pessoal.Schema).Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(ListaPKPessoal).ExecuteAsCollection(Of GalmelioDal.DALPESSOAL.PessoalCollection)()

            ' Postal-code records for the loaded workers. Both the IRS-row path and the fallback
            ' path search this list by Pk_Codigo_Postal, so a code missing from it leaves
            ' CodPostal empty.
            Dim LtsCp As List(Of T_Codigos_Postai) = PService.DaListaCodigosPostaisPelaListaPessoal(ListPessoal)

            ' Abono values for the year. The filters keep only rubrics with TipoAbono 1,
            ' Retroactivo 0 and a linked RubricasDescontaDesconto row whose Irs is not 0. These
            ' rows are read only when a month has no taxable income of its own, to supply
            ' VTTributavel.
            Dim DSIRS As DataSet = GalmelioDal.DALPESSOAL.DB.Select(Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.Mes, VencimentosAbono.Columns.Valor, TabelaRubrica.Columns.ClassificacaoEconomica, TabelaRubrica.Columns.Designacao).
            From(Vencimento.Schema).
            InnerJoin(VencimentosAbono.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
            InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, VencimentosAbono.Fk_AbonoColumn).
            InnerJoin(RubricasDescontaDesconto.Fk_RubricaColumn, TabelaRubrica.Pk_TabelaRubricaColumn).
            Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                And(Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal).
                And(TabelaRubrica.Columns.TipoAbono).IsEqualTo(1).
                And(TabelaRubrica.Columns.Retroactivo).IsEqualTo(0).
                And(RubricasDescontaDesconto.Columns.Irs).IsNotEqualTo(0).
            OrderAsc(Vencimento.Columns.Mes).
            ExecuteDataSet()

            ' IRS rows joined to the worker's name, tax number, address and postal-code id. The
            ' SQL expressions add the rescission, current-year and holiday/Christmas parts into
            ' one ValorTributavelCorrenteAno column. They also add the matching discounts and
            ' AcertoRetroativos into one DescontoCorrenteAno column, so the loop reads each of
            ' these as a single total.
            Dim DSIRSDESCONTO As DataSet = GalmelioDal.DALPESSOAL.DB.Select(Vencimento.Columns.Fk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, GalmelioDal.DALPESSOAL.Pessoal.Columns.Morada, GalmelioDal.DALPESSOAL.Pessoal.Columns.Id_CodPostal, Vencimento.Columns.Mes, VencimentosDescontosIR.Columns.ValorTributavelPensoes, "(" & _
                                             VencimentosDescontosIR.Columns.TributavelRescicao & " + " & VencimentosDescontosIR.Columns.ValorTributavelCorrenteAno & " + " & VencimentosDescontosIR.Columns.TributavelSubFerias & " + " & VencimentosDescontosIR.Columns.TributavelSubNatal & ") AS  ValorTributavelCorrenteAno ", VencimentosDescontosIR.Columns.ValorTributavelAnosAnteriores, _
                                             "(" & VencimentosDescontosIR.Columns.DescontoCorrenteAno & " + " & VencimentosDescontosIR.Columns.DescontoSubFerias & " + " & _
                                             VencimentosDescontosIR.Columns.DescontoSubNatal & " + " & _
                                             VencimentosDescontosIR.Columns.TotalRescicao & " + " & _
                                             "(" & VencimentosDescontosIR.Columns.AcertoRetroativos & "))" & _
                                             " AS DescontoCorrenteAno", VencimentosDescontosIR.Columns.DescontoPensoes, VencimentosDescontosIR.Columns.DescontoAnosAnteriores).
                From(Vencimento.Schema).
                    InnerJoin(VencimentosDescontosIR.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
                    InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                    And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                    And(Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal).
                OrderAsc(Vencimento.Columns.Mes).
                ExecuteDataSet()

            ' Supplementary IRS rows. Each ValorDesconto, ValorDescontoFerias and
            ' ValorDescontoNatal alias already includes its own AcertoRetroativos amount, added in
            ' SQL.
            Dim DSIRSSUPL As DataSet = GalmelioDal.DALPESSOAL.DB.Select(Vencimento.Columns.Fk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, GalmelioDal.DALPESSOAL.Pessoal.Columns.Morada, GalmelioDal.DALPESSOAL.Pessoal.Columns.Id_CodPostal, Vencimento.Columns.Mes, _
                                                 VencimentosDescontosIRSSupl.Columns.ValorTributavel, VencimentosDescontosIRSSupl.Columns.ValorTributavelFerias, VencimentosDescontosIRSSupl.Columns.ValorTributavelNatal, _
                                                 "(" & VencimentosDescontosIRSSupl.Columns.ValorDesconto & " + " & "(" & VencimentosDescontosIRSSupl.Columns.AcertoRetroativos & ")) AS ValorDesconto ", _
                                                 "(" & VencimentosDescontosIRSSupl.Columns.ValorDescontoFerias & " + " & "(" & VencimentosDescontosIRSSupl.Columns.AcertoRetroativosFerias & ")) AS ValorDescontoFerias ", _
                                                 "(" & VencimentosDescontosIRSSupl.Columns.ValorDescontoNatal & " + " & "(" & VencimentosDescontosIRSSupl.Columns.AcertoRetroativosNatal & ")) AS ValorDescontoNatal ", _
                                                 VencimentosDescontosIRSSupl.Columns.ValorTributavelAnosAnteriores, VencimentosDescontosIRSSupl.Columns.ValorDescontoAnosAnteriores).
            From(Vencimento.Schema).
                InnerJoin(VencimentosDescontosIRSSupl.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
                InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
            Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                And(Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal).
                OrderAsc(Vencimento.Columns.Mes).
            ExecuteDataSet()

            ' ADSE deductions. ADSEFacultativa splits them into two groups in the month loop, and
            ' AnoDesconto decides whether an amount counts as earlier-year or current-year.
            Dim DSADSE As DataSet = GalmelioDal.DALPESSOAL.DB.Select(Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.Mes, VencimentosDescontosADSE.Columns.ADSEFacultativa, VencimentosDescontosADSE.Columns.AnoDesconto, VencimentosDescontosADSE.Columns.ValorDesconto).
            From(Vencimento.Schema).
            InnerJoin(VencimentosDescontosADSE.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
            Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                And(Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal).
            OrderAsc(Vencimento.Columns.Mes).
            ExecuteDataSet()

            ' CGA deductions that have a DataEfeito. The left join keeps rows with no situation
            ' code, and for those Codigo comes back as DBNull.
            Dim DSCGA As DataSet = GalmelioDal.DALPESSOAL.DB.Select(Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.Mes, VencimentosDescontosCGA.Columns.Desconto, VencimentosDescontosCGA.Columns.DataEfeito, CodigosSituacaoCGA.Columns.Codigo, VencimentosDescontosCGA.Columns.Remuneracao).
            From(Vencimento.Schema).
            InnerJoin(VencimentosDescontosCGA.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
            LeftOuterJoin(CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn, VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn).
            Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                And(Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal).
                And(VencimentosDescontosCGA.Columns.DataEfeito).IsNotNull().
            OrderAsc(Vencimento.Columns.Mes).
            ExecuteDataSet()

            ' Seg Social deductions. SinalDias gives the sign of each amount, and AnoMesReferencia
            ' decides whether it counts as earlier-year or current-year.
            Dim DSSEGSOCIAL As DataSet = GalmelioDal.DALPESSOAL.DB.Select(Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.Mes, VencimentosDescontosSegSocial.Columns.AnoMesReferencia, _
                                                   VencimentosDescontosSegSocial.Columns.ValorDesconto, VencimentosDescontosSegSocial.Columns.SinalDias).
            From(Vencimento.Schema).
            InnerJoin(VencimentosDescontosSegSocial.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
            Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                And(Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal).
            OrderAsc(Vencimento.Columns.Mes).
            ExecuteDataSet()

            ' Other deductions with their TipoDesconto, excluding the codes in
            ' ListTipoDescontoDeclaracao. The month loop then routes types 2, 13 and 14 to 17 and
            ' ignores every other type.
            Dim DSDSES As DataSet = GalmelioDal.DALPESSOAL.DB.Select(Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.Mes, VencimentosDesconto.Columns.Valor, Desconto.Columns.TipoDesconto).
            From(Vencimento.Schema).
            InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
            InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).
            Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                And(Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal).
                And(Desconto.Columns.TipoDesconto).NotIn(ListTipoDescontoDeclaracao).
            OrderAsc(Vencimento.Columns.Mes).
            ExecuteDataSet()

            'ciclo de cada trabalhador com manipulação dos registos em cada tabela
            For xPessoal = 0 To ListaPKPessoal.Count - 1

                ' A new table and list are created for each worker, so no rows carry over from one
                ' worker to the next.
                Dim DT_REL031 As New DataTable
                Dim LtsDts As New List(Of DataTable)

                ' These are declared outside the month loop, so the header data found in any
                ' month's IRS rows stays set for all later months and for the dictionary key.
                Dim Trabalhador, CF, Morada, CodPostal As String
                Trabalhador = ""
                CF = ""
                Morada = ""
                CodPostal = ""

                ' Column order matters because Rows.Add below fills the row by position. Several
                ' column names differ from the accumulators that feed them; see the Rows.Add call
                ' for the exact mapping.
                DT_REL031.Columns.Add("Mes", GetType(Integer))
                DT_REL031.Columns.Add("TTributavel", GetType(Double))
                DT_REL031.Columns.Add("IRS", GetType(Double))
                DT_REL031.Columns.Add("Taxa_Trib", GetType(Double))
                DT_REL031.Columns.Add("Taxa_IRS", GetType(Double))
                DT_REL031.Columns.Add("SS", GetType(Double))
                DT_REL031.Columns.Add("SS_Facultativo", GetType(Double))
                DT_REL031.Columns.Add("PA", GetType(Double))
                DT_REL031.Columns.Add("Outros", GetType(Double))
                DT_REL031.Columns.Add("TAnosAnteriores", GetType(Double))
                DT_REL031.Columns.Add("TTributavelH", GetType(Double))
                DT_REL031.AcceptChanges()

                ' Each pass of this loop produces exactly one row, so every table has twelve rows
                ' in month order.
                For xMes = 1 To 12
                    'variaveis de acumular valores
                    Dim VTTributavel, VIRS, V_SS, V_CGA, V_ADSE, V_oTRIT, V_oCPR, V_Outros, V_TrabstAnterior, V_oTRITT, V_oCPRT, V_Quot, V_SSAnt As Double
                    ' In VB, a Dim without an initializer inside a loop keeps its value from the
                    ' previous pass. These assignments are what reset every accumulator to zero at
                    ' the start of each month.
                    V_TrabstAnterior = 0.0
                    VTTributavel = 0.0
                    VIRS = 0.0
                    V_SS = 0.0
                    V_CGA = 0.0
                    V_ADSE = 0.0
                    V_oTRIT = 0.0
                    V_oCPR = 0.0
                    V_Outros = 0.0
                    V_oTRITT = 0.0
                    V_oCPRT = 0.0
                    V_Quot = 0.0
                    V_SSAnt = 0.0

                    'ciclo dos registos da tabela de rendimentos de IRS do TRAB
                    Dim rowsIRS As DataRow() = DSIRSDESCONTO.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & "")
                    For Each rowIRS In rowsIRS

                        'obter dados do trabalhador apenas na primeira iteração
                        If Trim(Trabalhador) = "" Then
                            If Not rowIRS("Nome") Is DBNull.Value Then
                                Trabalhador = rowIRS("Nome")
                            End If
                            If Not rowIRS("CF") Is DBNull.Value Then
                                CF = rowIRS("CF")
                            End If
                            If Not rowIRS("Morada") Is DBNull.Value Then
                                ' Line breaks in the stored address become spaces, because the
                                ' address ends up inside the single-line dictionary key.
                                Morada = Replace(rowIRS("Morada"), vbCrLf, " ")
                            End If
                            If Not rowIRS("Id_CodPostal") Is DBNull.Value Then
                                ' A postal-code id of 0 is treated the same as no postal code, and
                                ' CodPostal stays empty.
                                If CInt(rowIRS("Id_CodPostal")) <> 0 Then
                                    Dim IdCodPostal As Integer = rowIRS("Id_CodPostal")
                                    Dim Cp As T_Codigos_Postai = Nothing
                                    Cp = LtsCp.Find(Function(C) C.Pk_Codigo_Postal = IdCodPostal)

                                    If Cp IsNot Nothing Then
                                        CodPostal = Cp.Codigo & "-" & Cp.CP3 & " " & Cp.Localidade
                                    End If
                                End If
                            End If

                        End If

                        'preencher o array de valores
                        Dim MRIRS As Integer = rowIRS("Mes")
                        ' A month matches if it equals xMes or is xMes with 2, 3 or 4 put in front
                        ' of it. For example, xMes = 3 accepts Mes 3, 23, 33 and 43, and xMes = 12
                        ' accepts 12, 212, 312 and 412. Since "Mes >= xMes" already held, only
                        ' this test decides.
                        If MRIRS = xMes OrElse (MRIRS = CInt("2" & xMes)) OrElse (MRIRS = CInt("3" & xMes)) OrElse MRIRS = CInt("4" & xMes) Then
                            ' This sum is written to the TTributavelH column.
                            V_TrabstAnterior += Util.TryGetValue(Of Double)(rowIRS("ValorTributavelPensoes"), 0) 'ValorTributavelRendimentosCorrentesPrecedentesAnoCorrente
                            Dim VTRIOAA As Double = Util.TryGetValue(Of Double)(rowIRS("DescontoPensoes"), 0)

                            ' CDbl fails on DBNull, so this column and the three below it must
                            ' have a value in every matching row.
                            VTTributavel += CDbl(rowIRS("ValorTributavelCorrenteAno"))
                            V_oTRITT += CDbl(rowIRS("ValorTributavelAnosAnteriores"))

                            ' DescontoPensoes is added into the IRS total. In the output row,
                            ' DescontoAnosAnteriores (V_oCPRT) is also added into the IRS column.
                            VIRS += CDbl(rowIRS("DescontoCorrenteAno")) + VTRIOAA
                            V_oCPRT += CDbl(rowIRS("DescontoAnosAnteriores"))
                        Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                            'in-active, já considerados acima
                        End If

                    Next

                    'ciclo dos registos da tabela de rendimentos de IRS SUPLEMENTOS DO TRAB
                    Dim rowsIRS_SUPL As DataRow() = DSIRSSUPL.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & "")
                    ' The supplementary rows feed Taxa_Trib (V_oTRIT) and Taxa_IRS (V_oCPR). Their
                    ' earlier-year taxable amounts go into V_oTRITT, which also holds the main IRS
                    ' earlier-year amounts.
                    For Each rowIRSSUPL In rowsIRS_SUPL
                        Dim MRIRS As Integer = rowIRSSUPL("Mes")
                        If MRIRS = xMes OrElse (MRIRS = CInt("2" & xMes)) OrElse (MRIRS = CInt("3" & xMes)) OrElse MRIRS = CInt("4" & xMes) Then
                            'acumular valores de rendimento do suplemento de férias
                            Dim VR_SUPL As Double = Util.TryGetValue(Of Double)(rowIRSSUPL("ValorTributavel"), 0)
                            Dim VR_SUPLFER As Double = Util.TryGetValue(Of Double)(rowIRSSUPL("ValorTributavelFerias"), 0)
                            Dim VR_SUPLNAT As Double = Util.TryGetValue(Of Double)(rowIRSSUPL("ValorTributavelNatal"), 0)
                            'acumular valores de descontos no suplemento de férias
                            Dim VD_SUPL As Double = Util.TryGetValue(Of Double)(rowIRSSUPL("ValorDesconto"), 0)
                            Dim VD_SUPLFER As Double = Util.TryGetValue(Of Double)(rowIRSSUPL("ValorDescontoFerias"), 0)
                            Dim VD_SUPLNAT As Double = Util.TryGetValue(Of Double)(rowIRSSUPL("ValorDescontoNatal"), 0)

                            ' Try with a default of 0.0 treats a missing or null value as zero, so
                            ' this can add nothing but never fails the loop.
                            V_oTRITT += rowIRSSUPL.Try("ValorTributavelAnosAnteriores", 0.0)
                            V_oTRIT += VR_SUPL + VR_SUPLFER + VR_SUPLNAT
                            V_oCPR += VD_SUPL + VD_SUPLFER + VD_SUPLNAT + rowIRSSUPL.Try("ValorDescontoAnosAnteriores", 0.0)
                        Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                            'in-active, já considerados acima
                        End If
                    Next

                    ' Starts as False for each month. It becomes True when any matching Seg Social
                    ' row in this month has a non-zero discount. This flag then decides where the
                    ' ADSE amounts with ADSEFacultativa = 0 go, and where TipoDesconto 14 to 17
                    ' goes. For that reason the Seg Social loop must run before those loops.
                    Dim FlagDescontosADSENotCUA As Boolean = False

                    'INSERIR VALORES DE DESCONTOS NA SEGSOCIAL ClassificacaoEconomica = 21
                    'ciclo dos registos da tabela de valores da determinacao da segsocial
                    Dim rowsSEGSOC As DataRow() = DSSEGSOCIAL.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & "")
                    For Each rowSEGSOC In rowsSEGSOC
                        ' A null SinalDias counts as "+". Only "-" turns the amount negative, so
                        ' for example a 40 marked "-" subtracts 40.
                        Dim Triador As String = Util.TryGetValue(Of String)(rowSEGSOC("SinalDias"), "+")
                        Dim Triador2 As Double = 1
                        If Triador = "-" Then Triador2 = -1

                        Dim MRSEGSOC As Integer = rowSEGSOC("Mes")
                        If MRSEGSOC = xMes OrElse (MRSEGSOC = CInt("2" & xMes)) OrElse (MRSEGSOC = CInt("3" & xMes)) OrElse MRSEGSOC = CInt("4" & xMes) Then
                            'preencher o array de valores
                            If CDbl(rowSEGSOC("ValorDesconto")) <> 0 Then FlagDescontosADSENotCUA = True
                            ' The first four characters of AnoMesReferencia are read as a year.
                            ' Values from a year before Ano go to V_SSAnt, and all others go to
                            ' V_SS.
                            If CInt(Mid(CStr(rowSEGSOC("AnoMesReferencia")), 1, 4)) < Ano Then
                                V_SSAnt += Triador2 * CDbl(rowSEGSOC("ValorDesconto"))
                            Else
                                V_SS += Triador2 * CDbl(rowSEGSOC("ValorDesconto"))
                            End If

                        Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                            'in-active, já considerados acima
                        End If
                    Next

                    ' A negative earlier-year total is folded into the current total, and the
                    ' current total is then raised to zero if it went below. For example, V_SS =
                    ' 50 and V_SSAnt = -80 give V_SS = -30, which becomes 0, and V_SSAnt becomes
                    ' 0. This runs before the CGA and ADSE amounts are added, so those are not
                    ' netted this way.
                    If V_SSAnt < 0 Then
                        V_SS = V_SS + V_SSAnt
                        V_SSAnt = 0.0
                    End If
                    If V_SS < 0 Then
                        V_SS = 0.0
                    End If

                    'INSERIR VALORES DOS DESCONTOS DE CGA
                    Dim rowsCGA As DataRow() = DSCGA.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & "")
                    For Each rowCGA In rowsCGA

                        Dim MCGA As Integer = rowCGA("Mes")
                        If MCGA = xMes OrElse (MCGA = CInt("2" & xMes)) OrElse (MCGA = CInt("3" & xMes)) OrElse MCGA = CInt("4" & xMes) Then
                            'preencher o array de valores

                            Dim ValorDescontoCGA As Double = rowCGA("Desconto")
                            ' When the situation code is "81", the row's Remuneracao, or 0 if it
                            ' is null, is used instead of its Desconto.
                            If Util.TryGetValue(Of String)(rowCGA("Codigo"), "") = "81" Then
                                ValorDescontoCGA = Util.TryGetValue(Of Double)(rowCGA("Remuneracao"), 0)
                            End If

                            ' Both sides go through Util.CDateMinha. A DataEfeito before the first
                            ' day of Ano goes to V_SSAnt, and any other date goes to V_SS.
                            If Util.CDateMinha(rowCGA("DataEfeito")) < Util.CDateMinha("01-01-" & Ano) Then
                                V_SSAnt += ValorDescontoCGA
                            Else
                                V_SS += ValorDescontoCGA
                            End If

                        Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                            'in-active, já considerados acima
                        End If

                    Next


                    'INSERIR VALORES DOS DESCONTOS DE ADSE
                    'confirmar se há descontos na SS
                    If FlagDescontosADSENotCUA = False Then
                        ' Runs only when no Seg Social discount was found this month. The ADSE
                        ' amounts with ADSEFacultativa = 0 then count as SS: earlier-year ones in
                        ' V_SSAnt, the rest in V_SS.
                        Dim rowsADSE As DataRow() = DSADSE.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & " and ADSEFacultativa = 0")
                        For Each rowADSE In rowsADSE
                            Dim MRADSE2 As Integer = rowADSE("Mes")
                            If MRADSE2 = xMes OrElse (MRADSE2 = CInt("2" & xMes)) OrElse (MRADSE2 = CInt("3" & xMes)) OrElse MRADSE2 = CInt("4" & xMes) Then
                                If CInt(rowADSE("AnoDesconto")) < Ano Then
                                    V_SSAnt += CDbl(rowADSE("ValorDesconto"))
                                Else
                                    V_SS += CDbl(rowADSE("ValorDesconto"))
                                End If
                            Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                                'in-active, já considerados acima
                            End If
                        Next
                    End If

                    'inserir valores de desconto do CUA
                    Dim rowsADSE2 As DataRow() = DSADSE.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & " and ADSEFacultativa <> 0")
                    For Each rowADSE In rowsADSE2


                        Dim MRADSE As Integer = rowADSE("Mes")
                        If MRADSE = xMes OrElse (MRADSE = CInt("2" & xMes)) OrElse (MRADSE = CInt("3" & xMes)) OrElse MRADSE = CInt("4" & xMes) Then

                            If CInt(rowADSE("AnoDesconto")) < Ano Then
                                ' Despite its name, V_CGA holds only ADSE amounts from years
                                ' before Ano here. The CGA rows themselves were added to V_SS and
                                ' V_SSAnt above.
                                V_CGA += CDbl(rowADSE("ValorDesconto"))
                            Else
                                V_ADSE += CDbl(rowADSE("ValorDesconto"))
                            End If
                        Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                            'in-active, já considerados acima
                        End If

                    Next


                    'INSERIR VALORES DE DESCONTO ACOMUL DA SS e a ADSE se houverem
                    'confirmar se há descontos na SS

                    If FlagDescontosADSENotCUA = True Then

                        ' When Seg Social discounts exist this month, the ADSE amounts with
                        ' ADSEFacultativa = 0 are treated like the other group. Earlier-year
                        ' amounts go to V_CGA and the rest to V_ADSE, so they land in
                        ' SS_Facultativo instead of SS.
                        Dim rowsADSE3 As DataRow() = DSADSE.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & " and ADSEFacultativa = 0")
                        For Each rowADSE In rowsADSE3

                            Dim MRADSE As Integer = rowADSE("Mes")
                            If MRADSE = xMes OrElse (MRADSE = CInt("2" & xMes)) OrElse (MRADSE = CInt("3" & xMes)) OrElse MRADSE = CInt("4" & xMes) Then

                                If CInt(rowADSE("AnoDesconto")) < Ano Then
                                    V_CGA += CDbl(rowADSE("ValorDesconto"))
                                Else
                                    V_ADSE += CDbl(rowADSE("ValorDesconto"))
                                End If

                            Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                                'in-active, já considerados acima
                            End If

                        Next

                    End If

                    'INSERIR VALORES DE DESCONTO DA QUOTA SINDICAL/UNIÃO == 13
                    Dim rowsS13 As DataRow() = DSDSES.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & " and TipoDesconto = 13")
                    ' Type 13 amounts are summed in V_Outros, which is written to the PA column.
                    For Each rowS13 In rowsS13
                        Dim MRSEGSOC As Integer = rowS13("Mes")
                        If MRSEGSOC = xMes OrElse (MRSEGSOC = CInt("2" & xMes)) OrElse (MRSEGSOC = CInt("3" & xMes)) OrElse MRSEGSOC = CInt("4" & xMes) Then
                            'preencher o array de valores
                            V_Outros += CDbl(rowS13("Valor"))
                        Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                            'in-active, já considerados acima
                        End If
                    Next

                    'INSERIR VALORES DE DESCONTOS DO BPE, ACCAPTS E OUTROS
                    Dim rowsDSES As DataRow() = DSDSES.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & " and TipoDesconto <> 13")
                    ' The remaining types are split by the Select Case below. Any type not listed
                    ' there adds nothing to the row.
                    For Each rowDSES In rowsDSES
                        Dim MRDSES As Integer = rowDSES("Mes")
                        If MRDSES = xMes OrElse (MRDSES = CInt("2" & xMes)) OrElse (MRDSES = CInt("3" & xMes)) OrElse MRDSES = CInt("4" & xMes) Then
                            'preencher o array de valores

                            Select Case CInt(rowDSES("TipoDesconto"))
                                ' Type 2 goes to V_Quot, which is written to the Outros column.
                                Case 2
                                    'V_OUTROS (Contribuições Quotizações)
                                    V_Quot += CDbl(rowDSES("Valor"))
                                ' Types 14 to 17 follow the Seg Social flag: they go to V_ADSE
                                ' (SS_Facultativo) when the flag is True, and to V_SS (SS) when it
                                ' is False.
                                Case 14, 15, 16, 17
                                    'V_OUTROS (outros descontos p/IRS)
                                    If FlagDescontosADSENotCUA = True Then
                                        V_ADSE += CDbl(rowDSES("Valor"))
                                    Else
                                        V_SS += CDbl(rowDSES("Valor"))
                                    End If
                                Case Else

                            End Select

                        Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                            'in-active, já considerados acima
                        End If
                    Next


                    'INSERIR VALORES DE BASE9+AMI)='5',1,2) CPR CURRENTEx
                    If VTTributavel = 0.0 And V_TrabstAnterior = 0.0 Then
                        'se tiver remuneração na CPR para períodos no ano corrente
                        'inserir os valores como CPR
                        If V_SS <> 0.0 OrElse V_ADSE <> 0.0 OrElse V_Outros <> 0.0 OrElse V_Quot <> 0.0 Then
                            ' Reached only when the month has no current-year taxable income and
                            ' no TTributavelH income, and at least one of SS, ADSE, type 13 or
                            ' type 2 is non-zero. The month's abonos from DSIRS are then used as
                            ' the taxable amount.
                            Dim rowsAbonos As DataRow() = DSIRS.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & "")
                            For Each rowDSES In rowsAbonos
                                Dim MRDSSEST As Integer = rowDSES("Mes")
                                If MRDSSEST = xMes OrElse (MRDSSEST = CInt("2" & xMes)) OrElse (MRDSSEST = CInt("3" & xMes)) OrElse MRDSSEST = CInt("4" & xMes) Then
                                    'preencher o array de valores
                                    VTTributavel += CDbl(rowDSES("Valor"))
                                Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                                    'in-active, já considerados acima
                                End If
                            Next
                        Else
                            'se tiver a inserir subs de férias/natal para períodos já anteriormente inseridos
                            'então inserir os respetivos valores nesses períodos e nunca no período do subs correspondente aqui feito o controle
                            If V_oTRITT = 0.0 Then
                                ' Same abono fill, used when all those deductions are zero. It is
                                ' skipped when V_oTRITT is non-zero. For example, a month with
                                ' only earlier-year taxable income keeps TTributavel at 0.
                                Dim rowsAbonos As DataRow() = DSIRS.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(xPessoal) & " and Mes >= " & xMes & "")
                                For Each rowDSES In rowsAbonos
                                    Dim MRDSSEST As Integer = rowDSES("Mes")
                                    If MRDSSEST = xMes OrElse (MRDSSEST = CInt("2" & xMes)) OrElse (MRDSSEST = CInt("3" & xMes)) OrElse MRDSSEST = CInt("4" & xMes) Then
                                        'preencher o array de valores
                                        VTTributavel += CDbl(rowDSES("Valor"))
                                    Else 'ROWS DOS SUPLEMENTOS DE FÉRIAS E NATAL
                                        'in-active, já considerados acima
                                    End If
                                Next
                            End If
                        End If
                    End If

                    'MESES SEM REMUNERAÇÃO AUFERIDA
                    'caso o trabalhador não tenha nenhum valor no mês correspondente apagar todos os possíveis valores
                    If V_oTRITT + VTTributavel + V_TrabstAnterior + VIRS + V_oCPRT = 0 Then
                        ' The month counts as empty when the five income and IRS totals add up to
                        ' 0. In that case SS, its earlier-year part, ADSE, type 13 and type 2 are
                        ' cleared. V_CGA, V_oTRIT and V_oCPR keep what they collected.
                        V_SS = 0.0
                        V_ADSE = 0.0
                        V_SSAnt = 0.0
                        V_Outros = 0.0
                        V_Quot = 0.0
                    End If

                    ' The values are written by position, each passed through Util.Arredonda with
                    ' 2. IRS = VIRS + V_oCPRT, SS = V_SS + V_SSAnt, SS_Facultativo = V_ADSE +
                    ' V_CGA, PA = V_Outros, Outros = V_Quot, TAnosAnteriores = V_oTRITT and
                    ' TTributavelH = V_TrabstAnterior.
                    DT_REL031.Rows.Add(xMes, Util.Arredonda(VTTributavel, 2), Util.Arredonda(VIRS + V_oCPRT, 2), Util.Arredonda(V_oTRIT, 2), Util.Arredonda(V_oCPR, 2), Util.Arredonda(V_SS + V_SSAnt, 2), Util.Arredonda(V_ADSE + V_CGA, 2), Util.Arredonda(V_Outros, 2), Util.Arredonda(V_Quot, 2), Util.Arredonda(V_oTRITT, 2), Util.Arredonda(V_TrabstAnterior, 2))
                    'V_oTRITT = pagamentos referentes a anos anteriores

                    DT_REL031.AcceptChanges()

                Next

                ' If none of the worker's IRS rows gave a name, the header comes from the worker's
                ' own record instead. Here the address is used as stored, with any line breaks
                ' left in.
                If Trim(Trabalhador) = "" Then

                    'escrever directamente
                    Dim C As New GalmelioDal.DALPESSOAL.Pessoal(ListaPKPessoal(xPessoal))

                    Trabalhador = C.Nome
                    ' The tax number and postal code are copied only when they have a value, so
                    ' they stay empty otherwise. The postal code is looked up in LtsCp the same
                    ' way as in the IRS-row path.
                    If C.CfHasValue Then
                        CF = C.Cf
                    End If
                    Morada = C.Morada

                    If C.Id_CodPostalHasValue Then
                        If C.Id_CodPostal <> 0 Then
                            Dim IdCodPostal As Integer = C.Id_CodPostal
                            Dim Cp As T_Codigos_Postai = Nothing
                            Cp = LtsCp.Find(Function(D) D.Pk_Codigo_Postal = IdCodPostal)

                            If Cp IsNot Nothing Then
                                CodPostal = Cp.Codigo & "-" & Cp.CP3 & " " & Cp.Localidade
                            End If
                        End If
                    End If

                End If

                LtsDts.Add(DT_REL031)
                ' The key starts with the primary key. If the same PK appears twice in
                ' ListaPKPessoal, it gives the same key, and Dictionary.Add throws
                ' ArgumentException on the second one.
                _res.Add(ListaPKPessoal(xPessoal) & "#" & Trabalhador & "#" & CF & "#" & Morada & " " & CodPostal, LtsDts)

            Next

            ' Workers are added in the order of ListaPKPessoal, and an empty list returns an empty
            ' dictionary.
            Return _res
        End Function

    End Class

End Namespace
