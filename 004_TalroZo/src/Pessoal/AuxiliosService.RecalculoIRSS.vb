' Recalculates the supplementary IRS deduction (IRSS) on the salary records of one year and month.
' It can either preview the differences or save them. Each salary row is rebuilt through
' VencimentosService, and its IRSS deduction is recomputed in place while all deductions are
' summed. In preview mode it returns only the rows whose IRS or IRSS changes at two decimals; in
' save mode it saves and logs every row. When saving for an explicit list of records, it then
' regenerates the month's bank file and refreshes the IRS/IRSS deduction slips from the
' recalculated deduction sheet.
Imports MilaLia.Core
Imports MilaLia.Core.Web.Auth
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports SubSonic
Imports System.Data
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.NUCLEOS
Imports System.Data.SqlClient
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_.LANGs
Imports TalroZo.GLOBAL_

Namespace Pessoal
    Partial Public Class AuxiliosService

#Region "Auxilios"

        ''' <summary>
        ''' 2015.28.0.8843 Recalcula IRSS do Pessoal Docente de Janeiro 2016, com novas Percentagens de IRSS apartir de 1 de Janeiro 2016. 
        '''  Devolve uma lista com funcionários que tem IRSS Diference. Para Ficheiro de Log de ajuste
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <param name="ListaVencimentos">Para que listas funcionários quer recalcular. Se branco, executa para todos.</param>
        ''' <param name="ParaGravar">True Grava</param>
        ''' <param name="NIFEscola">Quando em UE, se Migrado para multimoeda faz atualização em EURO.</param>
        ''' <returns>Lista de Funcionários com Irss diferente:  PK_Vencimento, NumProc;Nome;IRSS_Actual;irss_novo</returns>
        ''' <remarks>Já devolve vencimentos gravados convertidos para EURO. 
        ''' 2015.28.0.8843 Vai alterar guias de descontos gravadas para a valor em EURO.
        '''</remarks>
        Public Function RecalculaIRSS_Janeiro2016(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal ListaVencimentos As List(Of Integer), ByVal ParaGravar As Boolean, ByVal LogUtilizadorIP As String,
                                         ByVal NIFEscola As String) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim Resultado As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim TGService As New TabelasGeraisService
            Dim VencService As New VencimentosService
            Dim UtilServ As New TalroZo.GLOBAL_.UtilService

            Const uTAG = "Auxilio Recalculo IRSS JAN "
            Dim TAGLOg As String = uTAG & Ano

            ' Computed once and passed to both the rebuild and the save of every record, so all
            ' records of the run use the same currency mode.
            Dim EsMoeda_Europeia As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

            Dim sSQL As String = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade, Pessoal.Docente "
            sSQL &= "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            sSQL &= "WHERE (Ano = @Ano) AND (Mes = @Mes) "
            ' An empty list adds no filter, so every salary record of the month is processed.
            If ListaVencimentos.Count <> 0 Then
                sSQL &= "AND (PK_Vencimento IN " & UtilServ.BuildIN(ListaVencimentos, "") & ") "
            End If

            Dim DadosVenc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter("Ano", Ano), {SQL.Parameter("Mes", Mes)})

            Dim PK_Pessoal, FonteFinanciamento, Actividade, PK_Vencimento As Integer
            Dim NumHoras, TotalAbonos As Double
            Dim pDocente As String

            For Each row As DataRow In DadosVenc.Rows
                PK_Pessoal = UtilServ.TryGetValue(row("FK_Pessoal"), 0)
                FonteFinanciamento = UtilServ.TryGetValue(row("FonteFinanciamento"), 0)
                Actividade = UtilServ.TryGetValue(row("Actividade"), 0)
                NumHoras = UtilServ.TryGetValue(row("HorarioSemanal"), 0R)
                TotalAbonos = UtilServ.TryGetValue(row("TotalAbonos"), 0R)
                PK_Vencimento = UtilServ.TryGetValue(row("PK_Vencimento"), 0)
                pDocente = UtilServ.TryGetValue(row("Docente"), "")
                ' Only a flag that trims to exactly "S" marks the person as teaching staff;
                ' anything else, including an empty value, gives False.
                Dim iDocente As Integer = If(Trim(pDocente) = "S", 1, 0)
                Dim Docente As Boolean = CBool(iDocente)
                ' Rebuilds the full salary DTO, including its Vencimentos_Descontos list, which
                ' the loop below reads and edits in place.
                Dim VencimtoFunc As DTOVencimento = VencService.DaVencimentoFuncionario(1, PK_Pessoal, Ano, Mes, FonteFinanciamento,
                                    Actividade, NumHoras, True, TAGLOg, PK_Vencimento, "", EsMoeda_Europeia, -1, False, 0, NIFEscola, False)

                'Guarda
                Dim Old_TotalDescontos As Double = 0
                ' IRS is not recalculated: its old and new values below are both taken from the
                ' same stored deduction.
                Dim Old_TotalIRS As Double = 0
                Dim Old_TotalIRSS As Double = 0
                Dim New_TotalIRS As Double = 0
                Dim New_TotalIRSS As Double = 0
                ' Old_TotalDescontos ends up as the new deduction total, because the IRSS value is
                ' added only after it has been replaced. Example: IRS 100, IRSS going from 20 to
                ' 25, and other deductions of 10 give 135.
                For Each Desconto As DTOVencimentoDesconto In VencimtoFunc.Vencimentos_Descontos
                    Select Case Desconto.Tipo_Desconto
                        Case Descontos_Tipos_Base.IRS
                            ' These are plain assignments, so if a list held several IRS entries,
                            ' the last one would win.
                            Old_TotalIRS = Desconto.Valor_Desconto
                            New_TotalIRS = Desconto.Valor_Desconto
                            Old_TotalDescontos += Desconto.Valor_Desconto
                        Case Descontos_Tipos_Especiais.IRSS
                            Old_TotalIRSS = Desconto.Valor_Desconto
                            ' The new IRSS is worked out from the rebuilt salary and its current
                            ' deduction list. Writing it back into Desconto changes the list
                            ' itself, and the later SaveVencimento persists that list.
                            Dim DescontoIRSS_Novo As DTOVencimentoDesconto = VencService.CalculaDesconto_IRSSuplementar(PK_Vencimento, 1, PK_Pessoal, Ano, Mes, VencimtoFunc, VencimtoFunc.Vencimentos_Descontos, TAGLOg, Nothing, False, False)
                            Desconto.Valor_Desconto = DescontoIRSS_Novo.Valor_Desconto
                            Desconto.DTO_DescIRSSuplementar = DescontoIRSS_Novo.DTO_DescIRSSuplementar
                            Old_TotalDescontos += Desconto.Valor_Desconto
                            New_TotalIRSS = DescontoIRSS_Novo.Valor_Desconto
                        Case Else
                            Old_TotalDescontos += Desconto.Valor_Desconto
                    End Select
                Next

                ' The save branch writes every processed record, even when its IRSS did not
                ' change.
                If ParaGravar Then
                    'NOTA: Atenção acertar TotalReceber (e outros PK=9) se existe ABonos em EURO, Devem ficar no recibo em escudos.......
                    '20180620: Mesmo com varios abonos em EURO necessita apenas de multiplicar pela taxa de conversão
                    ' como se serás abobnso em Eruos.
                    Dim TotalReceber As Double = Math.Round(TotalAbonos - Old_TotalDescontos, 2)

                    ' Example: abonos of 1000 and deductions of 135 give a Total_Receber of
                    ' 865.00, with both totals rounded to cents.
                    VencimtoFunc.Vencimentos_DadosFunc.Total_Descontos = Math.Round(Old_TotalDescontos, 2)
                    VencimtoFunc.Vencimentos_DadosFunc.Total_Receber = TotalReceber

                    ' The Docente flag from the Pessoal join is passed along with the edited DTO.
                    VencService.SaveVencimento(1, TAGLOg, Docente, True, VencimtoFunc, False, LogUtilizadorIP, EsMoeda_Europeia, False, NIFEscola, False, 0)

                    'LOG

                    TGService.SaveRegistoLOG(Ano, UCase(TAGLOg), "Recalculou vencimento PK:" & VencimtoFunc.Vencimentos_DadosFunc.PK_Vencimento & " Nome:" & VencimtoFunc.Vencimentos_DadosFunc.Nome_Pessoal, Nothing, LogUtilizadorIP)
                Else
                    'Ver e apresentar..
                    If Math.Round(Old_TotalIRS, 2) <> Math.Round(New_TotalIRS, 2) OrElse Math.Round(Old_TotalIRSS, 2) <> Math.Round(New_TotalIRSS, 2) Then
                        ' Loads the person only for the process number and name. The name is
                        ' joined to the funding source with "##" so both travel in one field.
                        Dim xFunc As New GalmelioDal.DALPESSOAL.Pessoal(VencimtoFunc.FK_Pessoal)
                        Resultado.Add(New DTOValidadorDadosFunc(VencimtoFunc.Vencimentos_DadosFunc.PK_Vencimento, xFunc.Pk_Pessoal, xFunc.Numproc, xFunc.Nome & "##" & VencimtoFunc.Vencimentos_DadosFunc.Fonte_Financiamento, Docente, Old_TotalIRS, New_TotalIRS, Old_TotalIRSS, New_TotalIRSS))
                    End If
                End If
            Next

            ' The bank file and slips are rebuilt only when saving for an explicit list, so a save
            ' over the whole month skips this block. With And, both conditions are always
            ' evaluated.
            If ParaGravar And ListaVencimentos.Count > 0 Then
                Dim BancService As New BancosService
                ' The existing file's reference, NIB and transfer date are read before it is
                ' deleted, because CalculaValoresFicheiroBanco generates the file again without
                ' them.
                Dim ID_FicheiroBanco As Integer = BancService.DaIDFicheiroBanco(IDEscola, Ano, Mes)
                'Corrigido 2013_39_11 falha ao guardar referencia e NIB
                Dim ReferenciaEscolaBanco As String = ""
                Dim NIBEscola As String = ""
                Dim DataTransferencia As DateTime = Nothing
                Dim FB As New GalmelioDal.DALPESSOAL.FicheiroBanco(ID_FicheiroBanco)
                ReferenciaEscolaBanco = FB.ReferenciaEscolaBanco
                NIBEscola = FB.NIBEscola
                DataTransferencia = FB.DataTransferencia
                BancService.ApagaFicheiroBanco(ID_FicheiroBanco, TAGLOg)
                BancService.CalculaValoresFicheiroBanco(IDEscola, Ano, Mes, LogUtilizadorIP)
                ' The saved bank details are restored only when a file existed before; with an ID
                ' of 0, the regenerated file keeps its defaults.
                If ID_FicheiroBanco <> 0 Then BancService.RepoeDadosFicheiroBanco(IDEscola, Ano, Mes, ReferenciaEscolaBanco, NIBEscola, DataTransferencia, LogUtilizadorIP)

                Dim UtilVen As New UtilVencimentosFolhas
                'Folha Descontos
                Dim FolhaGuiasDescontos As List(Of DTOGuiaDescontoVencimento) = UtilVen.DaValoresDescontosFolhaVencimentos(IDEscola, Ano, Mes, New List(Of Integer) From {GLOBAL_.FFService.GetFF_111(Ano, ""), FFService.GetFF_123(Ano, Mes, ""), 153, 242}, SortOrderDeclaracaoDescontos.NumProc_Asc, "", True, False, True)
                'Guias dos Descontos Gravadas IRS + IRSS 
                Dim ListaGuiasDescontosIRS_IRSS = UtilVen.DaGuiasDescontosVencimentos(IDEscola, Ano, Mes, GLOBAL_.FFService.GetFF_111(Ano, ""), False)
                'Actualizar Guias guardadas FF111 + FF123 + FF153
                For Each GD As DTOGuiaDescontoVencimento In ListaGuiasDescontosIRS_IRSS
                    ' Only IRS and IRSS slips are updated; slips for every other deduction type
                    ' are left untouched.
                    Select Case GD.Tipo_Desconto
                        Case Descontos_Tipos_Base.IRS, Descontos_Tipos_Especiais.IRSS
                            'Saber se Guia já foi pagamento , se sim não convem actualizar guia.. Todas as guias de IRS ja tem guarddo apena data pagamento.
                            If GD.Data_Pagamento.Length < 5 Then
                                Dim TipoDescontoGuia As Integer = GD.Tipo_Desconto
                                ' Find returns the first sheet entry with the same deduction type,
                                ' or Nothing when the sheet has none, in which case the slip is
                                ' left as it was.
                                Dim FolhaGD As DTOGuiaDescontoVencimento = FolhaGuiasDescontos.Find(Function(p) p.Tipo_Desconto = TipoDescontoGuia)
                                If Not FolhaGD Is Nothing Then
                                    'Actualizar guia
                                    Dim GuiaGravadaEdit As New GalmelioDal.DALPESSOAL.GuiasVencimento(GD.PK_GuiaDescontoVencimento)
                                    ' IsNew means the key did not load an existing slip, so
                                    ' nothing is saved and no new slip is created.
                                    If Not GuiaGravadaEdit.IsNew Then
                                        'Actualizar e Guardar
                                        GuiaGravadaEdit.Valor = Math.Round(FolhaGD.Valor_Guia, 2)
                                        GuiaGravadaEdit.FF111Valor = Math.Round(FolhaGD._FF111Valor, 2)
                                        GuiaGravadaEdit.FF123Valor = Math.Round(FolhaGD._FF123Valor, 2)
                                        GuiaGravadaEdit.FF153Valor = Math.Round(FolhaGD._FF153Valor, 2)
                                        GuiaGravadaEdit.FF242Valor = Math.Round(FolhaGD._FF242Valor, 2)
                                        GuiaGravadaEdit.Save(LogUtilizadorIP)
                                    End If
                                End If
                            End If
                    End Select
                Next

            End If

            ' In save mode no rows are added, so the list comes back empty.
            Return Resultado
        End Function

#End Region



    End Class


End Namespace
