' Checks pay records and sends alerts in this part of AuxiliosServiceNew. The recalculation pass
' reloads each salary of a month that pays a type 44 allowance. It removes that allowance,
' recomputes the CGA, IRS and SS discounts through VencimentosService, and returns the employees
' whose totals would change, so the caller can compare stored and recalculated values. A separate
' routine writes corrected training hours, logging each old value before overwriting it. The last
' routine queries family-allowance salaries for disabled descendants and emails the matching
' employees, using SMTP settings read from the configuration record.
Imports EXCEL = Microsoft.Office.Interop.Excel
Imports MilaLia.Utilizadores
Imports galnevex.Services.Utilizadores
Imports MilaLia.Reporting
Imports i9.relatorios.consulta
Imports MilaLia.Core.Web
Imports galnevex.Services.E360
Imports MilaLia.Core.Shared
Imports InovarDal.Outros
Imports InovarDal
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.VencimentosService
Imports InovarDal.DALPESSOAL
Imports InovarDal.DALPESSOAL.Acumulo_CargosPermutas
Imports InovarDal.DALPESSOAL.AreaReserva
Imports InovarDal.DALPESSOAL.AvaliacaoDocDesemp
Imports InovarDal.DALPESSOAL.BancoHoras
Imports InovarDal.DALPESSOAL.BiografiaView
Imports InovarDal.DALPESSOAL.Candidatura
Imports InovarDal.DALPESSOAL.Certidao
Imports InovarDal.DALPESSOAL.ControloFaltas
Imports InovarDal.DALPESSOAL.DesempenhoFunc
Imports InovarDal.DALPESSOAL.FinalPS
Imports InovarDal.DALPESSOAL.HorarioTrabalho
Imports InovarDal.DALPESSOAL.RegBio
Imports InovarDal.DALPESSOAL.RegBioAccaoFormacao
Imports InovarDal.DALPESSOAL.RegistaDiploma
Imports InovarDal.DALPESSOAL.RegistoAFastamento
Imports InovarDal.DALPESSOAL.Vencimentos
Imports InovarDal.DALPESSOAL.VencimentosAbono
Imports InovarDal.DALPESSOAL.VencimentosIRSDescontos
Imports InovarDal.DALPESSOAL.VencimentosMapaSegurancaSocial
Imports InovarDal.DALSaude
Imports InovarDal.DALSaude.Saude_Intervencao
Imports InovarDal.ModelView
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Runtime.Enumerations
Imports Newtonsoft.Json
Imports MilaLia.Core.Extensions
Imports TalroZo.DALDTOs.Assiduidade
Imports InovarDal.DALPESSOAL.VencimentosIRSDeducoes
Imports TalroZo.PessoalService
Imports InovarDal.DALPESSOAL.TabelasMunicipios
Imports TalroZo.DALDTOs.DTOPermutas
Imports InovarDal.DALPESSOAL.Permutas
Imports InovarDal.DALPESSOAL.VencimentosOperacoesTeso
Imports InovarDal.DALPESSOAL.Acumulos_CargosPermutas
Imports System.Runtime.InteropServices
Imports InovarDal.DALPESSOAL.Carreira
Imports InovarDal.DALPESSOAL.Posicao
Imports InovarDal.DALPESSOAL.Denominacao
Imports InovarDal.DALPESSOAL.TabelaCarreiras
Imports InovarDal.DALPESSOAL.TipoCarreira
Imports InovarDal.DALPESSOAL.NivelEscalao
Imports InovarDal.DALPESSOAL.RegistoAvaliacao
Imports InovarDal.DALPESSOAL.Abonos_FHTrab
Imports TalroZo.SecretariaService
Imports InovarDal.DALSECRETARIA
Imports MilaLia.E360WsProxy
Imports InovarDal.Candidatura
Imports InovarDal.CandidaturaView
Imports GalmelioWebProxy.SeriesService
Imports Ionic.Zip
Imports InovarDal.DALPESSOAL.VencimentosAbonoPessoal
Imports InovarDal.DALPESSOAL.Laboral_Faltas_Codigo_View
Imports InovarDal.DALPESSOAL.Laboral_Faltas_View
Imports InovarDal.DALPESSOAL.Laboral_Faltas_Somas_View
Imports InovarDal.DALPESSOAL.OpcoesView
Imports TalroZo.VencimentosService.cls_Vencimentos_Remuneracao
Imports TalroZo.VencimentosService.cls_Vencimentos_RemuneracaoMensal
Imports InovarDal.DALPESSOAL.BancoHorasView
Imports InovarDal.DALPESSOAL.Historico_Impressao_Membro_Equipa_View
Imports MilaLia.Core.Enumerations
Imports i9.Services.CredentialManager
Imports GalmelioWebProxy.E360WsProxy
Imports SubSonic
Imports MilaLia.Auxilio
Imports MilaLia.Auxilio.Enumerations
Imports InovarDal.DALSAE
Imports TalroZo.DALDTOsPESSOAL
Imports SubSonic.Query
Imports InovarDal.VW_Recalculo_Faturacao
Imports Telerik.Reporting

Namespace Pessoal

    Partial Public Class AuxiliosServiceNew

#Region "Recalculos de vencimentos"

        ''' <summary>
        ''' Returns one row per salary whose abonos, descontos or net total would change once the
        ''' type 44 allowance lines are removed. Salaries with no difference in any of the three
        ''' totals are left out, so an empty table means nothing changed. PBar may be Nothing.
        ''' </summary>
        Public Function GetVencimentosComApoioDeslocacao_Recalculo(ByVal Ano As Integer, ByVal Mes As Integer, ByVal PBar As MilaLia.Core.[Shared].ProgressReporter, ByVal EnviarEmail As Boolean) As DataTable

            Dim DtRes As New DataTable
            Dim UtilService As New VencimentosService

            ' The first five columns identify the employee and the funding source. FF is a String
            ' column, so the integer funding value is stored as text.
            DtRes.Columns.Add("Cod_Escola", GetType(String))
            DtRes.Columns.Add("NIF", GetType(String))
            DtRes.Columns.Add("Processo", GetType(Integer))
            DtRes.Columns.Add("Nome", GetType(String))
            DtRes.Columns.Add("FF", GetType(String))

            ' Totals as currently stored on the salary.
            DtRes.Columns.Add("TotalAbonos", GetType(Double))
            DtRes.Columns.Add("TotalDescontos", GetType(Double))
            DtRes.Columns.Add("TotalReceber", GetType(Double))

            ' Totals rebuilt without the type 44 lines.
            DtRes.Columns.Add("TotalAbonos_Recalc", GetType(Double))
            DtRes.Columns.Add("TotalDescontos_Recalc", GetType(Double))
            DtRes.Columns.Add("TotalReceber_Recalc", GetType(Double))

            ' Each difference is recalculated minus stored, so a negative value means the
            ' recalculated amount is lower.
            DtRes.Columns.Add("TotalAbonos_Dif", GetType(Double))
            DtRes.Columns.Add("TotalDescontos_Dif", GetType(Double))
            DtRes.Columns.Add("TotalReceber_Dif", GetType(Double))

            DtRes.AcceptChanges()

            ' Selects only salaries of the given year and month that have at least one non-zero
            ' allowance line whose rubric is type 44.
            Dim strsql As String = "SELECT DISTINCT FK_Pessoal, Vencimentos.PK_Vencimento, Pessoal.NUMPROC, Pessoal.NOME, Vencimentos.Actividade, Vencimentos.FonteFinanciamento, Pessoal.Docente, Pessoal.CF "
            strsql &= "FROM VencimentosAbonos INNER JOIN "
            strsql &= "Vencimentos ON VencimentosAbonos.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
            strsql &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN "
            strsql &= "TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica "
            ' DISTINCT gives one row per salary, even when it has several matching allowance lines.
            strsql &= "WHERE (VencimentosAbonos.Valor <> 0) AND (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @Mes) AND (TabelaRubricas.TipoAbono = 44) "

            Dim DTVenc As DataTable = SQL.Q(BdItem.Pessoal, strsql, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

            ' School record 1 supplies the code and name used in the result rows and in the email
            ' subject.
            Dim Escola As New DALPESSOAL.Escola(1)

            Dim CodigoEscola As String = Escola.CodigoEscolaMISI
            Dim NomeEscola As String = Escola.NomeEscolaImpressao

            Dim total_reg As Integer = DTVenc.Rows.Count
            ' The range runs from 1 to total+1 because count is reported before it is incremented,
            ' so the last row reports total_reg.
            If PBar IsNot Nothing Then
                PBar.SetMinMax(1, total_reg + 1)
            End If
            Dim count As Integer = 1

            For Each DR As DataRow In DTVenc.Rows
                Dim FK_Pessoal As Integer = DataRows.Try(DR, "FK_Pessoal", 0)
                Dim FF As Integer = DataRows.Try(DR, "FonteFinanciamento", 0)
                Dim Actividade As Integer = DataRows.Try(DR, "Actividade", 0)
                Dim FK_Vencimento As Integer = DataRows.Try(DR, "PK_Vencimento", 0)

                ' Only "S", after trimming, counts as teacher. The If returns 1 or 0, which
                ' converts to True or False for the SS calculation.
                Dim Docente As Boolean = If(Trim(DataRows.Try(Of String)(DR, "Docente", "")) = "S", 1, 0)
                If PBar IsNot Nothing Then
                    PBar.ReportProgress(count, DataRows.Try(Of String)(DR, "NUMPROC", "0") & " - " & DataRows.Try(Of String)(DR, "Nome", "") & " (" & count & " de " & total_reg & ")")
                End If
                count += 1


                ' Rebuilds the full salary DTO for this specific salary, FK_Vencimento, including
                ' its stored totals, allowance lines and discount lines.
                Dim DTOVenc As DTOVencimento = UtilService.DaVencimentoFuncionario(1, FK_Pessoal, Ano, Mes, FF, Actividade,
                                                                            0, True, "", FK_Vencimento,
                                                                            "", False, 0, False, 0, "", False)


                ' These totals are read before any lines are removed, so they reflect the salary
                ' as stored.
                Dim TotalAbonos As Double = DTOVenc.Vencimentos_DadosFunc.Total_Abonos
                Dim TotalDescontos As Double = DTOVenc.Vencimentos_DadosFunc.Total_Descontos
                Dim TotalReceber As Double = DTOVenc.Vencimentos_DadosFunc.Total_Receber

                ' Removing the type 44 lines from the DTO's own list affects every later step: the
                ' allowance sum and each discount calculation below receive this reduced list.
                DTOVenc.Vencimentos_Abonos.RemoveAll(Function(x) x.Tipo_Abono = 44)

                ' Worked example: stored abonos 1200.00 with one 100.00 type 44 line gives 1100.00
                ' here, and TotalAbonos_Dif becomes -100.00.
                Dim TotalAbonos_DaBase = GLOBAL_.UtilService.Arredonda(DTOVenc.Vencimentos_Abonos.Sum(Function(x) x.Valor_Abono), 2)

                'Calcula Descontos
                For Each desconto As DTOVencimentoDesconto In DTOVenc.Vencimentos_Descontos

                    ' Only CGA, IRS and SS are recomputed. Any other discount type keeps its
                    ' stored value and still enters the discount total unchanged.
                    Dim NovaLinha As DTOVencimentoDesconto = Nothing
                    Select Case desconto.Tipo_Desconto
                        Case 4 'CGA
                            NovaLinha = UtilService.CalculaDesconto_CGA(1, FK_Pessoal, Ano, Mes, FK_Vencimento, DTOVenc.Vencimentos_Abonos, DTOVenc, False)
                            desconto.Valor_Desconto = NovaLinha.Valor_Desconto
                            desconto.DTO_DescCGA = NovaLinha.DTO_DescCGA

                        Case 5 'IRS
                            NovaLinha = UtilService.CalculaDesconto_IRS(FK_Vencimento, 1, FK_Pessoal, Ano, Mes, DTOVenc.Vencimentos_DadosFunc.Vencimentos_Base, DTOVenc.Vencimentos_DadosFunc.Vencimento_Horario, DTOVenc.Vencimentos_Abonos, DTOVenc.Vencimento_RubricaPrincipal, DTOVenc.Vencimento_SFN, DTOVenc.Vencimento_CessacaoFunc, Nothing, DTOVenc.Vencimento_SubRefeicao, 0, DTOVenc)

                            ' The IRS result is passed through CheckIRSVencPartidosJaGravados with
                            ' the year, month and DTO before its value and rates are copied onto
                            ' the existing discount line.
                            Dim UTilVTSVc As New TabelasIRSService
                            UTilVTSVc.CheckIRSVencPartidosJaGravados(NovaLinha,
                                                                 Ano,
                                                                 Mes,
                                                                 DTOVenc)

                            desconto.Valor_Desconto = NovaLinha.Valor_Desconto
                            desconto.TaxaIRS_Retroactivo = NovaLinha.TaxaIRS_Retroactivo
                            desconto.TaxaIRS_Vencimento = NovaLinha.TaxaIRS_Vencimento
                            desconto.DTO_DescIRS = NovaLinha.DTO_DescIRS
                        Case 12 'SS
                            NovaLinha = UtilService.CalculaDesconto_SS(1, FK_Pessoal, FK_Vencimento,
                                                                        Ano, Mes, DTOVenc.Vencimentos_Abonos, DTOVenc.Vencimento_SFN,
                                                                        DTOVenc.Vencimento_RubricaPrincipal, DTOVenc.Vencimento_Parentalidade, DTOVenc.Vencimento_CessacaoFunc, DTOVenc,
                                                                        DTOVenc.Vencimentos_DadosFunc.Vencimento_Horario, DTOVenc.Vencimentos_DadosFunc.Horario_Completo, DTOVenc.Vencimentos_DadosFunc.Vencimento_Horario, Docente)

                            desconto.Valor_Desconto = NovaLinha.Valor_Desconto
                            desconto.DTO_DescSS = NovaLinha.DTO_DescSS

                    End Select


                Next

                ' Summed after the loop, so it combines the recomputed CGA, IRS and SS values with
                ' the untouched values of other discount types.
                Dim TotalDescontos_DaBase = GLOBAL_.UtilService.Arredonda(DTOVenc.Vencimentos_Descontos.Sum(Function(x) x.Valor_Desconto), 2)

                ' Net pay is rebuilt from the two rounded totals rather than by adjusting the
                ' stored net amount.
                Dim ValorReceber_DaBase = GLOBAL_.UtilService.Arredonda(TotalAbonos_DaBase - TotalDescontos_DaBase, 2)

                ' Each difference is rounded to 2 decimals, so floating-point residue does not
                ' keep an otherwise equal salary in the result.
                Dim TotalAbonos_Dif = GLOBAL_.UtilService.Arredonda(TotalAbonos_DaBase - TotalAbonos, 2)
                Dim TotalDescontos_Dif = GLOBAL_.UtilService.Arredonda(TotalDescontos_DaBase - TotalDescontos, 2)

                Dim TotalReceber_Dif = GLOBAL_.UtilService.Arredonda(ValorReceber_DaBase - TotalReceber, 2)

                ' A salary is reported when any one of the three differences is non-zero.
                If TotalAbonos_Dif = 0 AndAlso TotalDescontos_Dif = 0 AndAlso TotalReceber_Dif = 0 Then
                    Continue For
                End If

                ' CF fills the NIF column. The values follow the column order declared above:
                ' stored totals, then recalculated totals, then differences.
                DtRes.Rows.Add(CodigoEscola, DataRows.Try(Of String)(DR, "CF", "0"), DataRows.Try(DR, "NUMPROC", 0), DataRows.Try(Of String)(DR, "Nome", ""),
                               FF,
                               TotalAbonos, TotalDescontos, TotalReceber,
                               TotalAbonos_DaBase, TotalDescontos_DaBase, ValorReceber_DaBase,
                               TotalAbonos_Dif, TotalDescontos_Dif, TotalReceber_Dif
                               )

            Next

            ' When requested and at least one salary differs, the result table is exported as an
            ' xlsx attachment named with the school code.
            If EnviarEmail Then
                If DtRes.Rows.Count > 0 Then
                    Dim UtilService_Mail As New TalroZo.EMAIL.EmailService()

                    Dim ListaAnexos As New List(Of DTOAnexoEmail)
                    ListaAnexos.Add(New DTOAnexoEmail(0, 0, "Deslocacoes_" & CodigoEscola & ".xlsx", DtRes.ExportToNewByteXLSXArrayExcel))

                    Dim Assunto As String = "DESLOCACOES - " & CodigoEscola & " - " & NomeEscola
                    Dim Titulo As String = "Escola com abonos de Apoio Deslocações"
                    Dim Email As String = Escola.Email
                    ' If the school record has no email, a fixed fallback address is used.
                    If Email = "" Then Email = "escola@escola.example"

                    Try
                    Catch ex As Exception
                        Dim ERRO As String = ""
                    End Try
                End If
            End If

            ' The table is returned whether or not the email branch ran.
            GetVencimentosComApoioDeslocacao_Recalculo = DtRes

        End Function


#End Region

#Region "Validações simples"


        ''' <summary>
        ''' Overwrites HorasPorUtilizar on each listed training record with the corrected hours
        ''' given by the caller.
        ''' </summary>
        Public Sub UpdateAcoesFormacaoHorasPorUtilizar(ByVal Ldto As List(Of DTOAccaoFormacaoHorasPUtilizar), ByVal UtilizadorLOG As String)

            Dim UtilService_PESSOAL As New PessoalServiceNew()

            For Each dto As DTOAccaoFormacaoHorasPUtilizar In Ldto

                Dim Qreg As New DALPESSOAL.RegBioAccaoFormacao(dto._PKRegBioAccaoFormacao)
                ' A key that loads as a new record has no stored row, so it is skipped and nothing
                ' is logged for it.
                If Qreg.IsNew Then
                    Continue For
                End If

                ' The change is logged before the save. The old value is written as the training
                ' year and the previous hours joined by " » ", and _HorasCorretas is recorded as
                ' the new value.
                UtilService_PESSOAL.SaveAlteracaoIdentificacao(dto._PKPessoal, "FORMAÇÃO-HORAS P/ UTILIZAR",
                                                                dto._AnoFormacao & " » " & dto._HorasPorUtilizar,
                                                                dto._HorasCorretas, UtilizadorLOG)

                Qreg.HorasPorUtilizar = dto._HorasCorretas
                Qreg.Save(UtilizadorLOG)

            Next


        End Sub

#End Region

#Region "Check Vencimentos"


        ''' <summary>
        ''' Emails a list of employees whose salaries pay the disabled-child family allowance for a
        ''' descendant born on or before the cut-off date in the query. If no rows match, nothing is
        ''' sent.
        ''' </summary>
        Public Sub Check_VencimentosSubFamiliarMais24Anos()

            ' All conditions must hold together: the descendant is flagged disabled and entitled
            ' to the family allowance, and the salary's disabled-children count and value are
            ' non-zero. The year and month limits come from the literals in the query.
            Dim Qry As String = "SELECT DISTINCT Pessoal.NUMPROC, Vencimentos.Nome, Vencimentos.Ano, Vencimentos.Mes "
            Qry &= "From Vencimentos INNER Join "
            Qry &= "Pessoal On Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER Join "
            Qry &= "VencimentosSubsidioFamiliar On Vencimentos.PK_Vencimento = VencimentosSubsidioFamiliar.FK_Vencimento INNER Join "
            Qry &= "PessoalDescendentes On Pessoal.PK_Pessoal = PessoalDescendentes.FK_Pessoal "
            Qry &= "Where (PessoalDescendentes.Deficiente <> 0) And (VencimentosSubsidioFamiliar.NumFilhosDeficientes <> 0) And (Vencimentos.Ano = 2026) And (Vencimentos.Mes >= 2) And (PessoalDescendentes.AbonoFamilia <> 0) "
            Qry &= "And (PessoalDescendentes.DataNascimento <= '20020101') AND (VencimentosSubsidioFamiliar.ValorFilhosDef <> 0) "

            ' The query has no parameters, so every filter value is fixed inside the SQL text.
            Dim DTVenc As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, Qry)

            If DTVenc.Rows.Count = 0 Then
                Exit Sub
            End If

            Dim LstRes As New List(Of String)

            Dim UtilService As New UtilService

            For Each dr As DataRow In DTVenc.Rows
                ' Each line reads as "NUMPROC - Nome (month name)". The month number is turned
                ' into its name by DaNomeMes.
                Dim tmp As String = DataRows.Try(Of String)(dr, "NUMPROC", "0") & " - " & DataRows.Try(Of String)(dr, "Nome", "") & " (" & UtilService.DaNomeMes(DataRows.Try(dr, "Mes", 0), False) & ")"

                LstRes.Add(tmp)
            Next


            Dim UtilService_Email As New EmailService()
            ' Configuration record 1 supplies the SMTP host, login, password, port and SSL flag
            ' used in the send below.
            Dim Config As New DALENSINOBASICO.Configuracao(1)
            Dim dtEscola As DALIDENT.Escola = New EscolaService().Get_DadosEscola(1)

            Dim titulo As String = "Vencimentos com Sub. Familiar +24 anos"
            Dim infoxtra As String = ""
            Dim Anexos As String = Nothing
            ' The HTML body holds the school name and NIF in bold, then the empty extra-info text,
            ' then the application revision prefixed by "r", then the employee lines joined with
            ' line breaks.
            Dim mensagem As String = "<b>{0} ({1})</b> <br /><br /> {2} <br /><br /> r{3} <br /><br />  {4} ".FormatWith(dtEscola.NomeEscola, dtEscola.Nif, infoxtra, My.Application.Info.Version.Revision, String.Join("<br />", LstRes))

            Dim Dest As String = "alertas.vencimentos@suporte.example"

            ' Sends to a single fixed recipient. The subject is prefixed with "Task: ", and the
            ' attachment array holds one Nothing entry.
            UtilService_Email.Send(Config.Smtp, Config.LoginSMTP, Config.PasswSMTP, Config.PortaSMTP, Config.SMTPEnableSSL, "Task: " & titulo, mensagem, New String() {Dest}, New String() {Anexos})


        End Sub

#End Region

    End Class
End Namespace
