' Recalculates the IRS (type 5) and supplementary IRS (type 555) withholding on a month's salary
' records, either as a simulation that returns the people whose values would change or as a save
' that rewrites each record, logs it, and then rebuilds the bank file and the IRS/IRSS payment
' guides. The save path writes one D_LOG entry per record in the form
' "Recalculou_vencimento_PK:<id> ## Nome:<name>". The three list helpers read those entries back,
' split out the ids and use them to select salary records of people that were or were not yet
' recalculated. Each helper returns {-1} when it finds no people.
' CheckCorreuAuxilioRecalculoIRSDoMes decides from record creation dates and the presence of a log
' type whether a month counts as already handled.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.SubSonicHelper
Imports InovarDal.DALPESSOAL
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL


Namespace Pessoal

    Partial Public Class AuxiliosService

        ''' <summary>
        ''' For each record of Ano/Mes, rebuilds the record with DaVencimentoFuncionario, recomputes
        ''' its type 5 and 555 discounts in place and sums every discount. With ParaGravar it saves
        ''' and logs each record and returns an empty list. Without it, it adds a
        ''' DTOValidadorDadosFunc only where either IRS value, rounded to 2 decimals, differs before
        ''' and after recalculation.
        ''' </summary>
        Public Function RecalculaIRS_NovasTabelasIRS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal MesACorrigir As Integer, ByVal ListaVencimentos As List(Of Integer), ByVal ParaGravar As Boolean, ByVal LogUtilizadorIP As String, ByVal Log As String, ByVal PBar As MilaLia.Core.Shared.ProgressReporter, ByVal NIFEscola As String) As List(Of DTOValidadorDadosFunc)

            Dim Correcoes As New List(Of DTOValidadorDadosFunc)
            Dim TGS As New TabelasGeraisService
            Dim VencService As New VencimentosService
            Dim UtilService As New UtilService

            ' Read once and passed unchanged to every SaveVencimento call in the loop.
            Dim TemMultiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

            Dim ListaFKPessoal As New List(Of Integer)
            If ParaGravar = False Then 'Só ir buscar esta informação caso seja uma simulação de recalculo
                '(Se estiver a gravar vai buscar tb pessoas recalculadas mas com o mesmo valor para corrigir antes de quando se simula)
                Dim STRQuery As String = "SELECT distinct FK_Pessoal "
                STRQuery += "FROM Vencimentos "
                STRQuery += "WHERE (Ano = @Ano) AND (Mes = @MesACorrigir) "
                ListaFKPessoal = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("MesACorrigir", MesACorrigir)).ColumnAsList("FK_Pessoal")
            End If

            ' The join to Pessoal supplies Docente, Nome and NUMPROC for the progress text and the
            ' Docente flag passed to SaveVencimento.
            Dim STRQuery2 As String = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade, Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC "
            STRQuery2 += "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            STRQuery2 += "WHERE (Ano = @Ano) AND (Mes = @Mes) "
            ' An empty ListaVencimentos means every record of the month; a non-empty one also
            ' enables the bank file and guide rebuild after the loop.
            If ListaVencimentos.Count <> 0 Then
                STRQuery2 += "AND (PK_Vencimento IN " + UtilService.BuildIN(ListaVencimentos, "") + ") "
            End If
            Dim dadosVenc As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery2, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            Dim TotalReceber As Integer = dadosVenc.Rows.Count
            ' The range is 1 to count+1 and contador is reported before it is incremented, so 3
            ' records report 1, 2 and 3.
            If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, TotalReceber + 1)
            Dim contador As Integer = 1

            For Each dRow As DataRow In dadosVenc.Rows

                ' Null or missing columns fall back to 0, 0.0 or "".
                Dim PK_Pessoal As Integer = UtilService.TryGetValue(dRow("FK_Pessoal"), 0)
                Dim FFinanciamento As Integer = UtilService.TryGetValue(dRow("FonteFinanciamento"), 0)
                Dim Actividade As Integer = UtilService.TryGetValue(dRow("Actividade"), 0)
                Dim horarioSemanal As Double = UtilService.TryGetValue(dRow("HorarioSemanal"), 0.0)
                Dim TotalAbonos As Double = UtilService.TryGetValue(dRow("TotalAbonos"), 0.0)
                Dim IDVenc As Integer = UtilService.TryGetValue(dRow("PK_Vencimento"), 0)
                Dim DocenteStr As String = UtilService.TryGetValue(dRow("Docente"), "")
                ' Docente is set only when the column equals "S" after trimming.
                Dim Docente As Boolean = Trim(DocenteStr) = "S"

                If PBar IsNot Nothing Then PBar.ReportProgress(contador, dRow.Try(Of String)("NUMPROC", "0") & " - " & dRow.Try(Of String)("Nome", "") & " " & "(" & contador & " de " & TotalReceber & ")")
                contador += 1

                ' The discounts on the rebuilt record are taken as the values before
                ' recalculation; the loop below compares them with fresh IRS calculations and
                ' overwrites them.
                Dim NovoSubVenc As DTOVencimento = VencService.DaVencimentoFuncionario(1, PK_Pessoal, Ano, Mes, FFinanciamento, Actividade, horarioSemanal, True, Log, IDVenc, "", False, -1.0, False, 0.0, NIFEscola, False)

                ' TotalDescontosNovoVenc accumulates every discount after recalculation, while
                ' each IRS pair keeps the value from DaVencimentoFuncionario and the recalculated
                ' value.
                Dim TotalDescontosNovoVenc As Double = 0.0
                Dim IRSNovoVenc As Double = 0.0
                Dim IRSSuplementarNovoVenc As Double = 0.0
                Dim TotalIRS_NveVenc As Double = 0.0
                Dim TotalIRSSuplementar_NveVenc As Double = 0.0
                Dim IRSSuplementarNovoVenc_Natal_Novo As Double = 0.0
                Dim IRSSuplementarNovoVenc_Natal As Double = 0.0

                For Each dc As DTOVencimentoDesconto In NovoSubVenc.Vencimentos_Descontos

                    Select Case dc.Tipo_Desconto

                        ' The discount object is updated in place (value, both rates and
                        ' DTO_DescIRS), so the NovoSubVenc saved later carries the new IRS.
                        Case 5
                            IRSNovoVenc = dc.Valor_Desconto

                            Dim nIRS As DTOVencimentoDesconto = VencService.CalculaDesconto_IRS(IDVenc, 1, PK_Pessoal, Ano, Mes, NovoSubVenc.Vencimentos_DadosFunc.Vencimento_Horario, NovoSubVenc.Vencimentos_DadosFunc.Vencimento_Horario, NovoSubVenc.Vencimentos_Abonos, NovoSubVenc.Vencimento_RubricaPrincipal, NovoSubVenc.Vencimento_SFN, NovoSubVenc.Vencimento_CessacaoFunc, Nothing, NovoSubVenc.Vencimento_SubRefeicao, 0, NovoSubVenc)
                            dc.Valor_Desconto = nIRS.Valor_Desconto
                            dc.TaxaIRS_Retroactivo = nIRS.TaxaIRS_Retroactivo
                            dc.TaxaIRS_Vencimento = nIRS.TaxaIRS_Vencimento
                            dc.DTO_DescIRS = nIRS.DTO_DescIRS
                            TotalDescontosNovoVenc += dc.Valor_Desconto

                            TotalIRS_NveVenc = nIRS.Valor_Desconto

                        ' IRSSuplementarNovoVenc_Natal_Novo keeps the Christmas part before
                        ' recalculation and IRSSuplementarNovoVenc_Natal the part after it.
                        Case 555

                            IRSSuplementarNovoVenc = dc.Valor_Desconto
                            IRSSuplementarNovoVenc_Natal_Novo = dc.DTO_DescIRSSuplementar.ValorDesconto_Natal

                            ' The whole discount list is passed, so if the type 5 entry comes
                            ' earlier in the list it has already been replaced by its recalculated
                            ' value when this runs.
                            Dim nIRSSup As DTOVencimentoDesconto = VencService.CalculaDesconto_IRSSuplementar(IDVenc, 1, PK_Pessoal, Ano, Mes, NovoSubVenc, NovoSubVenc.Vencimentos_Descontos, Log, Nothing, False, False)
                            dc.Valor_Desconto = nIRSSup.Valor_Desconto
                            dc.DTO_DescIRSSuplementar = nIRSSup.DTO_DescIRSSuplementar
                            IRSSuplementarNovoVenc_Natal = nIRSSup.DTO_DescIRSSuplementar.ValorDesconto_Natal

                            TotalDescontosNovoVenc += dc.Valor_Desconto
                            TotalIRSSuplementar_NveVenc = nIRSSup.Valor_Desconto

                        ' Every other discount type is summed unchanged.
                        Case Else
                            TotalDescontosNovoVenc += dc.Valor_Desconto
                    End Select
                Next

                If ParaGravar = True Then 'Se estiver a simular não grava, apenas apresenta previsão do que vai gravar
                    ' Net pay uses TotalAbonos as read from the table, e.g. 1500.00 in allowances
                    ' minus 412.30 in new discounts gives 1087.70.
                    Dim TotalReceberNovoVenc = Math.Round(TotalAbonos - TotalDescontosNovoVenc, 2)

                    NovoSubVenc.Vencimentos_DadosFunc.Total_Descontos = Math.Round(TotalDescontosNovoVenc, 2)
                    NovoSubVenc.Vencimentos_DadosFunc.Total_Receber = TotalReceberNovoVenc


                    ' Persists NovoSubVenc with the replaced discounts and the new totals set
                    ' above.
                    VencService.SaveVencimento(1, Log, Docente, True, NovoSubVenc, False, LogUtilizadorIP, TemMultiMoeda, False, NIFEscola, False, 0.0)

                    ' This message separates the record id from the name with " ## ". The helpers
                    ' below only read log entries that have one.
                    TGS.SaveRegistoLOG(Ano, UCase(Log), "Recalculou_vencimento_PK:" & NovoSubVenc.Vencimentos_DadosFunc.PK_Vencimento & " ## Nome:" & NovoSubVenc.Vencimentos_DadosFunc.Nome_Pessoal, Nothing, LogUtilizadorIP)
                Else
                    'Não vai gravar 
                    'So calcula o IRS e se houve alteração adiciona na lista

                    If Math.Round(IRSNovoVenc, 2) <> Math.Round(TotalIRS_NveVenc, 2) OrElse Math.Round(IRSSuplementarNovoVenc, 2) <> Math.Round(TotalIRSSuplementar_NveVenc, 2) Then 'Simula recalculo do IRS para ver qual o valor que foi alterado
                        ' Loaded only to take the person's number and name for the result row.
                        Dim pess As New InovarDal.DALPESSOAL.Pessoal(NovoSubVenc.FK_Pessoal)

                        ' Christmas part after minus before, e.g. 30.00 after and 25.50 before
                        ' gives 4.50.
                        Dim IRSSuplementarNovoVenc_Natal_TotalDescontar As Double = Math.Round(IRSSuplementarNovoVenc_Natal - IRSSuplementarNovoVenc_Natal_Novo, 2)

                        ' A person with no record in MesACorrigir gets PK_Vencimento 0 in the
                        ' result row.
                        If ListaFKPessoal.Contains(pess.Pk_Pessoal) = False Then NovoSubVenc.Vencimentos_DadosFunc.PK_Vencimento = 0
                        ' Two arguments pack two values joined by "##" with no spaces: name with
                        ' funding source, and new supplementary IRS with the Christmas difference.
                        Correcoes.Add(New DTOValidadorDadosFunc(NovoSubVenc.Vencimentos_DadosFunc.PK_Vencimento, pess.Pk_Pessoal, pess.Numproc, pess.Nome & "##" & NovoSubVenc.Vencimentos_DadosFunc.Fonte_Financiamento, Docente, IRSNovoVenc, TotalIRS_NveVenc, IRSSuplementarNovoVenc, TotalIRSSuplementar_NveVenc & "##" & IRSSuplementarNovoVenc_Natal_TotalDescontar))
                    End If

                End If

            Next

            ' Runs only after a save restricted to an explicit record list, so the bank file and
            ' guides match the saved values.
            If ParaGravar = True And ListaVencimentos.Count > 0 Then

                Dim BService As New BancosService
                ' The school reference, NIB and transfer date are read from the current bank file
                ' before ApagaFicheiroBanco deletes it, since they are needed to restore it
                ' afterwards.
                Dim FK_FicheiroBanco As Integer = BService.DaIDFicheiroBanco(IDEscola, Ano, Mes)
                Dim REScola As String = ""
                Dim NIBEscola As String = ""
                Dim DataTransferencia As Date = Nothing
                Dim ficheiroBanco As New FicheiroBanco(FK_FicheiroBanco)
                REScola = ficheiroBanco.ReferenciaEscolaBanco
                NIBEscola = ficheiroBanco.NIBEscola
                DataTransferencia = ficheiroBanco.DataTransferencia

                BService.ApagaFicheiroBanco(FK_FicheiroBanco, Log)
                BService.CalculaValoresFicheiroBanco(IDEscola, Ano, Mes, LogUtilizadorIP)
                ' The saved values are restored only when a bank file existed (id not 0).
                If FK_FicheiroBanco <> 0 Then BService.RepoeDadosFicheiroBanco(IDEscola, Ano, Mes, REScola, NIBEscola, DataTransferencia, LogUtilizadorIP)


                Dim UtilService2 = New UtilVencimentosFolhas
                ' Per-discount-type totals of the month's salary sheet for the funding sources
                ' returned by GetFF_111 and GetFF_243 plus 242; they are the source for the guide
                ' amounts.
                Dim ListaFolha = UtilService2.DaValoresDescontosFolhaVencimentos(IDEscola, Ano, Mes, ({FFService.GetFF_111(Ano, ""), 242, FFService.GetFF_243(Ano, "")}.ToList()), 0, "", True, False, True)

                ' Payment guides of the month for the GetFF_111 funding source.
                Dim ListaD = UtilService2.DaGuiasDescontosVencimentos(IDEscola, Ano, Mes, FFService.GetFF_111(Ano, ""), False)

                For Each d In ListaD
                    ' Only IRS and IRSS guides are touched, and only those whose Data_Pagamento
                    ' has fewer than 5 characters; guides with a longer date string keep their
                    ' amounts.
                    If d.Tipo_Desconto = Descontos_Tipos_Base.IRS OrElse d.Tipo_Desconto = Descontos_Tipos_Especiais.IRSS Then
                        If d.Data_Pagamento.Length < 5 Then
                            Dim TipoDesconto = d.Tipo_Desconto
                            ' Takes the first sheet total of the same discount type; a guide with
                            ' no matching total is left unchanged.
                            Dim f = ListaFolha.Find(Function(e) e.Tipo_Desconto = TipoDesconto)

                            If f IsNot Nothing Then
                                ' Reloads the guide by key; a guide with no stored row (IsNew) is
                                ' not saved.
                                Dim dg As New GuiasVencimento(d.PK_GuiaDescontoVencimento)

                                If dg.IsNew = False Then
                                    ' Each amount, the total and every funding-source split, is
                                    ' replaced by the sheet value rounded to 2 decimals before one
                                    ' Save.
                                    dg.Valor = Math.Round(f.Valor_Guia, 2)
                                    dg.FF111Valor = Math.Round(f._FF111Valor, 2)
                                    dg.FF111Valor_D = Math.Round(f._FF111ValorD, 2)
                                    dg.FF111Valor_Nd = Math.Round(f._FF111ValorND, 2)
                                    dg.FF123Valor = Math.Round(f._FF123Valor, 2)
                                    dg.FF123Valor_D = Math.Round(f._FF123ValorD, 2)
                                    dg.FF123Valor_Nd = Math.Round(f._FF123ValorND, 2)
                                    dg.FF153Valor = Math.Round(f._FF153Valor, 2)
                                    dg.FF153Valor_D = Math.Round(f._FF153ValorD, 2)
                                    dg.FF153Valor_Nd = Math.Round(f._FF153ValorND, 2)
                                    dg.FF242Valor = Math.Round(f._FF242Valor, 2)
                                    dg.FF242Valor_D = Math.Round(f._FF242ValorD, 2)
                                    dg.FF242Valor_Nd = Math.Round(f._FF242ValorND, 2)
                                    dg.Save(LogUtilizadorIP)
                                End If
                            End If
                        End If
                    End If
                Next

            End If


            ' Holds rows only in simulation; the save path never adds to it.
            Return Correcoes

        End Function

        ''' <summary>
        ''' Returns True when the month has no record created on or before the date part of
        ''' DataMinima. Otherwise it returns True only if the year has any D_LOG entry of TipoLOG;
        ''' that log query does not filter by month.
        ''' </summary>
        Public Function CheckCorreuAuxilioRecalculoIRSDoMes(ByVal Ano As Integer, ByVal Mes As Integer, ByVal DataMinima As Date, ByVal TipoLOG As String) As Boolean

            Dim dadosVenc As New DataTable
            Dim UtilService As New UtilService

            Dim STRQuery As String = "SELECT DISTINCT FK_Pessoal "
            STRQuery += "FROM Vencimentos "
            STRQuery += "WHERE (Ano = @Ano) AND (Mes = @Mes) AND (" + UtilService.SQLDateLessOrEqual(Vencimento.Columns.CreatedOn, "@DataMinima") + ")"
            ' Only the date part of DataMinima is passed.
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("DataMinima", DataMinima.Date))

            If dadosVenc.Rows.Count = 0 Then
                Return True
            Else
                STRQuery = "SELECT RegistoLOG FROM D_LOG WHERE (AnoEconomico = @Ano) AND (TipoLOG = @TipoLOG) "
                dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("TipoLOG", TipoLOG))

                If dadosVenc.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Collects the record ids already logged under TipoLOG for Ano and finds the people with a
        ''' record in Mes whose id is not among them. It returns the ids of those people's January
        ''' records, whatever Mes was. It returns {-1} when there are no such people or none of them
        ''' has a January record.
        ''' </summary>
        Public Function GetFKVencimentoParaRecalcularIRSSJaneiroEmFevereiro2016(ByVal Ano As Integer, ByVal Mes As Integer, ByVal TipoLOG As String) As List(Of Integer)
            Dim STRQuery As String = ""
            Dim dadosVenc As New DataTable
            Dim UtilService As New UtilService
            Dim ListaPKVencimentos As New List(Of Integer)

            ' The -1 seed keeps each IN list built from ListaPKVencimentos non-empty even when no
            ' log entry parses.
            ListaPKVencimentos.Add(-1)

            'Ler todos os pk_vencimentos que estão no LOG

            STRQuery = "SELECT RegistoLOG FROM D_LOG WHERE (AnoEconomico = @Ano) AND (TipoLOG = @TipoLOG) "
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("TipoLOG", TipoLOG))

            For Each dr As DataRow In dadosVenc.Rows
                Dim msg As String = dr.Try(Of String)("RegistoLOG", "")
                ' Only entries with at least one " ## " are parsed; the text before it loses its
                ' prefix and is converted with CInt, e.g. "Recalculou_vencimento_PK:4821 ##
                ' Nome:…" yields 4821.
                Dim msgSep As String() = Split(msg, " ## ")
                If UBound(msgSep) >= 1 Then
                    Dim PK_V As Integer = CInt(Replace(msgSep(0), "Recalculou_vencimento_PK:", ""))
                    ListaPKVencimentos.Add(PK_V)
                End If
            Next

            'Ler todos os vencimentos do mês que não estão nessa lista

            STRQuery = "SELECT DISTINCT FK_Pessoal "
            STRQuery += "FROM Vencimentos "
            STRQuery += "WHERE (Ano = @Ano) AND (Mes = @Mes) AND (PK_Vencimento NOT IN " + UtilService.BuildIN(ListaPKVencimentos, "") + ")"
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            ' Reduces the result to the distinct FK_Pessoal values.
            Dim listaFkPessoal = dadosVenc.Distinct("FK_Pessoal").ToList()

            If listaFkPessoal.Count = 0 Then
                Return {-1}.ToList()
            End If

            'Ler todos os pk_vencimento dessas pessoas que estão em Janeiro

            STRQuery = "SELECT DISTINCT PK_Vencimento "
            STRQuery += "FROM Vencimentos "
            ' The month is fixed to January here; Mes only selects the people above.
            STRQuery += "WHERE (Ano = @Ano) AND (Mes = 1) AND (FK_Pessoal IN " + UtilService.BuildIN(listaFkPessoal, "") + ")"
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano))

            Dim listaFkVencimentosParaCalcular = dadosVenc.Distinct("PK_Vencimento").ToList()

            If listaFkVencimentosParaCalcular.Count = 0 Then
                Return {-1}.ToList()
            End If

            Return listaFkVencimentosParaCalcular

        End Function

        ''' <summary>
        ''' Same log parsing and people selection as the January variant. It returns every record in
        ''' Mes of a person who has at least one unlogged record that month, including that person's
        ''' records already logged. It returns {-1} when nothing is found.
        ''' </summary>
        Public Function GetFKVencimentoParaRecalcularVenc(ByVal Ano As Integer, ByVal Mes As Integer, ByVal LOG As String) As List(Of Integer)
            Dim STRQuery As String = ""
            Dim dadosVenc As New DataTable
            Dim UtilService As New UtilService
            Dim ListaPKVencimentos As New List(Of Integer)

            ListaPKVencimentos.Add(-1)

            'Ler todos os pk_vencimentos que estão no LOG
            STRQuery = "SELECT RegistoLOG FROM D_LOG WHERE (AnoEconomico = @Ano) AND (TipoLOG = @LOG) "
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("LOG", LOG))

            For Each dr As DataRow In dadosVenc.Rows
                Dim msg As String = dr.Try(Of String)("RegistoLOG", "")
                Dim msgSep As String() = Split(msg, " ## ")
                If UBound(msgSep) >= 1 Then
                    Dim PK_V As Integer = CInt(Replace(msgSep(0), "Recalculou_vencimento_PK:", ""))
                    ListaPKVencimentos.Add(PK_V)
                End If
            Next

            'Ler todos os vencimentos do mês que não estão nessa lista

            STRQuery = "SELECT DISTINCT FK_Pessoal "
            STRQuery += "FROM Vencimentos "
            STRQuery += "WHERE (Ano = @Ano) AND (Mes = @Mes) AND (PK_Vencimento NOT IN " + UtilService.BuildIN(ListaPKVencimentos, "") + ")"
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            Dim listaFkPessoal = dadosVenc.Distinct("FK_Pessoal").ToList()

            If listaFkPessoal.Count = 0 Then
                Return {-1}.ToList()
            End If

            STRQuery = "SELECT DISTINCT PK_Vencimento "
            STRQuery += "FROM Vencimentos "
            STRQuery += "WHERE (Ano = @Ano) AND (Mes = @Mes) AND (FK_Pessoal IN " + UtilService.BuildIN(listaFkPessoal, "") + ")"
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            Dim listaFkVencimentosParaCalcular = dadosVenc.Distinct("PK_Vencimento").ToList()

            If listaFkVencimentosParaCalcular.Count = 0 Then
                Return {-1}.ToList()
            End If

            Return listaFkVencimentosParaCalcular

        End Function

        ''' <summary>
        ''' The inverse selection: people with at least one logged record in Mes, returning all
        ''' their records of that month. It returns {-1} only when no such person exists; an empty
        ''' final query gives an empty list.
        ''' </summary>
        Public Function GetFKVencimentoComVencimentoNoAuxilioX(ByVal Ano As Integer, ByVal Mes As Integer, ByVal LOG As String) As List(Of Integer)
            Dim STRQuery As String = ""
            Dim dadosVenc As New DataTable
            Dim UtilService As New UtilService
            Dim ListaPKVencimentos As New List(Of Integer)

            ListaPKVencimentos.Add(-1)

            'Ler todos os pk_vencimentos que estão no LOG

            STRQuery = "SELECT RegistoLOG FROM D_LOG WHERE (AnoEconomico = @Ano) AND (TipoLOG = @LOG) "
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("LOG", LOG))

            For Each dr As DataRow In dadosVenc.Rows
                Dim msg As String = dr.Try(Of String)("RegistoLOG", "")
                Dim msgSep As String() = Split(msg, " ## ")
                If UBound(msgSep) >= 1 Then
                    Dim PK_V As Integer = CInt(Replace(msgSep(0), "Recalculou_vencimento_PK:", ""))
                    ListaPKVencimentos.Add(PK_V)
                End If
            Next

            'Ler todos os vencimentos do mês que estão nessa lista

            STRQuery = "SELECT DISTINCT FK_Pessoal "
            STRQuery += "FROM Vencimentos "
            ' IN instead of NOT IN, so only logged ids select people; the -1 seed matches no
            ' record.
            STRQuery += "WHERE (Ano = @Ano) AND (Mes = @Mes) AND (PK_Vencimento IN " + UtilService.BuildIN(ListaPKVencimentos, "") + ")"
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            Dim listaFkPessoal = dadosVenc.Distinct("FK_Pessoal").ToList()

            If listaFkPessoal.Count = 0 Then
                Return {-1}.ToList()
            End If

            STRQuery = "SELECT DISTINCT PK_Vencimento "
            STRQuery += "FROM Vencimentos "
            STRQuery += "WHERE (Ano = @Ano) AND (Mes = @Mes) AND (FK_Pessoal IN " + UtilService.BuildIN(listaFkPessoal, "") + ")"
            dadosVenc = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, STRQuery, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            Dim listaFkVencimentosParaCalcular = dadosVenc.Distinct("PK_Vencimento").ToList()

            Return listaFkVencimentosParaCalcular

        End Function

    End Class

End Namespace
