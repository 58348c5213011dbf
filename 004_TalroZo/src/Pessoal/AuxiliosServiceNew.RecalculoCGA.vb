' Recalculates the CGA discount on one month's salary records, and either previews the changes or
' saves them and rebuilds the month's CGA and bank files. Recalcula_CGA loads the month's records
' that carry the CGA discount and skips those tied to an active auxílio. For each remaining record
' it rebuilds the record through VencimentosService and compares the stored discount with a fresh
' calculation. The public Check* subs each start a background Task that calls a private routine;
' that routine queries TabelasGeraisService or the configuration, sends an email, and logs any
' failure with SaveRegistoLOG. The TempoServico methods update and read school codes on
' PessoalTempoServico rows matched by school description.
Option Strict Off

Imports InovarDal.DALPESSOAL
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace Pessoal

    Partial Public Class AuxiliosServiceNew

#Region "Central de auxílios"

#Region "Descontos CGA"

        ''' <summary>
        ''' Runs in two modes. When ParaGravar is False it returns one DTORecalculoVencimento per
        ''' processed record, holding the before value, the after value and the difference. When
        ''' ParaGravar is True it saves each record and regenerates the files, and returns an empty
        ''' list, because Res is filled only in the preview branch.
        ''' </summary>
        Public Function Recalcula_CGA(ByVal IDEscola As Integer,
                                      ByVal Ano As Integer,
                                      ByVal MesParaCorrecao As Integer,
                                      ByVal PBar As MilaLia.Core.Shared.ProgressReporter,
                                      ByVal ParaGravar As Boolean,
                                      ByVal LPksVencParaGravar As List(Of Integer),
                                      ByVal UtilizadorLog As String,
                                      ByVal Tlog As String,
                                      ByVal NIFEscola As String) As List(Of DTORecalculoVencimento)
            Dim Res As New List(Of DTORecalculoVencimento)

            Dim serviceVenc As New VencimentosService
            Dim serviceGerais As New TabelasGeraisService

            Dim MultiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda

            ' Discount type 4 identifies CGA here. The same code is used later to pick the CGA
            ' line out of the loaded record (Tipo_Desconto = 4), so both lookups must keep the
            ' same type.
            Dim IDDescontoCGA As Integer = New DescontosService().GetIDDescontoPeloTipo(4)

            'Vencs com auxilios que estao activos
            Dim service As New AuxiliosService
            ' Lists the salary PKs that have an active auxílio for this year and month. These
            ' records are skipped in the loop and never recalculated.
            Dim LIDsFK_VencComAuxilio As List(Of Integer) = service.GetFKVencimentoComVencimentoNoAuxilioX(Ano, MesParaCorrecao, Tlog)

            Dim SQLVencimentos As String = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, HorarioCompleto, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade, " _
                                           & "Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC, Mes "

            ' The inner join to VencimentosDescontos, filtered to the CGA discount below, returns
            ' only records that already have that discount. A record with more than one such line
            ' gives several rows, which is why the PKs are made distinct afterwards.
            SQLVencimentos += "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN VencimentosDescontos ON PK_Vencimento = FK_Vencimento "
            SQLVencimentos += "WHERE (Ano = @Ano) AND (Mes = @MesParaCorrecao) AND (VencimentosDescontos.FK_Desconto = @IDDescontoCGA) "

            ' The PK list narrows the query only when saving with a non-empty selection. In
            ' preview mode, or with an empty list, every matching record of the month is
            ' processed.
            If ParaGravar AndAlso LPksVencParaGravar.Count > 0 Then
                SQLVencimentos += "AND (PK_Vencimento IN " & BuildIN(LPksVencParaGravar, "") & ") "
            End If


            SQLVencimentos += "ORDER BY Pessoal.Nome "

            Dim D_Vencimentos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLVencimentos,
                                                   SQL.Parameter("Ano", Ano),
                                                   SQL.Parameter("MesParaCorrecao", MesParaCorrecao),
                                                   SQL.Parameter("IDDescontoCGA", IDDescontoCGA))

            ' Holds one entry per salary record, in the name order of the query. This list drives
            ' the loop and the progress count.
            Dim LIDsPK_Vencimento As List(Of Integer) = D_Vencimentos.ColumnAsList("PK_Vencimento").Distinct.ToList()

            Dim TotalVencs As Integer = LIDsPK_Vencimento.Count

            ' Sets the range to one step per record plus room for the two file phases. With 10
            ' records, the records report steps 1 to 10, the CGA file step 11 and the bank file
            ' step 12, against a maximum of 13.
            If PBar IsNot Nothing Then PBar.SetMinMax(1, TotalVencs + 3)

            Dim PBarActual As Integer = 1


            For Each IDPKVenc In LIDsPK_Vencimento

                Dim LDTORecalcVencimentoPessoal_Mes As New List(Of DTORecalculoVencimento_Mes)


                ' All rows for the same PK repeat the same person and salary columns, so the first
                ' row is enough to read them.
                Dim LRowsVenc() As DataRow = D_Vencimentos.Select("PK_Vencimento = " & IDPKVenc & "")

                '######################
                Dim Docente As String = LRowsVenc(0).Try("Docente", "")
                ' Only a trimmed "S" counts as teaching staff. This flag is passed to
                ' SaveVencimento when the record is written.
                Dim EhDocente As Boolean = Trim(Docente) = "S"

                Dim Nome As String = LRowsVenc(0).Try("Nome", "")
                Dim NumProc As Integer = LRowsVenc(0).Try("NumProc", 0)

                Dim FKPessoal As Integer = LRowsVenc(0).Try("FK_Pessoal", 0)

                Dim FonteFin As Integer = LRowsVenc(0).Try("FonteFinanciamento", 0)
                Dim Actividade As Integer = LRowsVenc(0).Try("Actividade", 0)

                Dim HorarioSemanal As Double = LRowsVenc(0).Try("HorarioSemanal", 0R)
                '######################

                If PBar IsNot Nothing Then PBar.ReportProgress(PBarActual, NumProc & " - " & Nome & " (" & PBarActual & " de " & TotalVencs & ")")
                ' The counter advances before the auxílio check, so skipped records still move the
                ' progress bar.
                PBarActual += 1

                'vencimento tem auxilio activo, por isso n é descontado o cga - os docs em falta so mudam de estado caso esteja tudo perfeito
                If LIDsFK_VencComAuxilio.Contains(IDPKVenc) Then
                    ' Records with an active auxílio are left unchanged and do not appear in the
                    ' preview result.
                    Continue For
                End If

                '#######################################################################################

                'NOrmal
                Dim DTOVenc As DTOVencimento = serviceVenc.DaVencimentoFuncionario(1, FKPessoal, Ano, MesParaCorrecao, FonteFin, Actividade, HorarioSemanal, True, "", IDPKVenc, "", MultiMoeda, -1, False, Nothing, NIFEscola, False)

                ' The CGA line currently stored on the rebuilt record supplies the before value.
                ' In save mode the same line receives the new value and detail.
                Dim VencDescontoCGA_ANTES As DTOVencimentoDesconto = DTOVenc.Vencimentos_Descontos.FirstOrDefault(Function(x) x.Tipo_Desconto = 4)
                Dim TotalDescontoANTES As Double = VencDescontoCGA_ANTES.Valor_Desconto

                ' Recalculates the CGA discount from the record's current abonos and the loaded
                ' DTOVenc, for the same school, person, year, month and PK.
                Dim DTOVencDescCGA_DEPOIS As DTOVencimentoDesconto = serviceVenc.CalculaDesconto_CGA(IDEscola, FKPessoal, Ano, MesParaCorrecao, IDPKVenc,
                                                                                                            DTOVenc.Vencimentos_Abonos, DTOVenc, MultiMoeda)

                Dim TotalDesconto_DEPOIS As Double = DTOVencDescCGA_DEPOIS.Valor_Desconto

                ' A positive difference means the new discount is larger. For example, a before
                ' value of 120.50 and an after value of 123.75 give 3.25.
                Dim Diferenca As Double = Arredonda(TotalDesconto_DEPOIS - TotalDescontoANTES, 2)

                If ParaGravar Then
                    'Update do desconto
                    VencDescontoCGA_ANTES.Valor_Desconto = DTOVencDescCGA_DEPOIS.Valor_Desconto
                    ' Copies both the amount and the CGA detail object, so the saved line matches
                    ' the recalculation and not only its total.
                    VencDescontoCGA_ANTES.DTO_DescCGA = DTOVencDescCGA_DEPOIS.DTO_DescCGA

                    'Gravar e update dos totais
                    Dim Total_Descontos As Double = 0.0R
                    ' Sums every discount line of the record, not just CGA, so other discounts
                    ' stay part of the total.
                    For Each item In DTOVenc.Vencimentos_Descontos : Total_Descontos += item.Valor_Desconto : Next
                    DTOVenc.Vencimentos_DadosFunc.Total_Descontos = Arredonda(Total_Descontos, 2)

                    ' Total_Receber is built from the unrounded sum. With abonos of 1500 and
                    ' discount lines of 120.25 and 300, Total_Descontos is 420.25 and
                    ' Total_Receber is 1079.75.
                    DTOVenc.Vencimentos_DadosFunc.Total_Receber = Arredonda(DTOVenc.Vencimentos_DadosFunc.Total_Abonos - Total_Descontos, 2)

                    ' Saves the updated record with its new totals. The log entry that follows
                    ' records the PK and the name of each saved record.
                    serviceVenc.SaveVencimento(1, Tlog, EhDocente, True, DTOVenc, False, UtilizadorLog, MultiMoeda, False, NIFEscola, False, 0)

                    Dim Logtext As String = "Recalculou_vencimento_PK:" & IDPKVenc & " ## Nome:" & Nome & ""
                    serviceGerais.SaveRegistoLOG(Ano, UCase(Tlog), Logtext, Nothing, UtilizadorLog)
                Else
                    ' Adds a single month entry for this record; the zero and empty arguments fill
                    ' fields that this recalculation does not use.
                    LDTORecalcVencimentoPessoal_Mes.Add(New DTORecalculoVencimento_Mes(0, "", IDPKVenc, TotalDescontoANTES, TotalDesconto_DEPOIS, Diferenca, 0R, 0R))

                    Res.Add(New DTORecalculoVencimento(IDPKVenc, FKPessoal, NumProc, Nome, Docente, LDTORecalcVencimentoPessoal_Mes))
                End If
            Next


            ' Runs only after every record has been saved, so the files are built from the new
            ' discount values. For each file, the first call fetches the month's current file so
            ' that its PK can be deleted, and the second call produces the file again.
            If ParaGravar Then
                If PBar IsNot Nothing Then PBar.ReportProgress(PBarActual, "A recalcular ficheiro CGA")
                PBarActual += 1
                Dim service_CGA As New UtilVencimentosCGAService()
                Dim DTOFich As DTOFicheiroCGA = service_CGA.DaFicheiroCGA(1, Ano, MesParaCorrecao, False, UtilizadorLog, False)
                service_CGA.ApagaFicheiroCGA(DTOFich.PK_FicheiroCGA, UtilizadorLog)
                'Criar ficheiro de novo
                DTOFich = service_CGA.DaFicheiroCGA(1, Ano, MesParaCorrecao, False, UtilizadorLog, False)

                If PBar IsNot Nothing Then PBar.ReportProgress(PBarActual, "A recalcular ficheiro Banco")
                PBarActual += 1

                Dim serviceBancos As New BancosService()
                ' The same bank list is used for both DaFicheiroBanco calls, so the rebuilt file
                ' is produced with the same bank data as the one it replaces.
                Dim ListaBancos As Dictionary(Of String, String) = serviceBancos.DaListaBancos()
                Dim DTFich As DTOFicheiroBanco = serviceBancos.DaFicheiroBanco(1, Ano, MesParaCorrecao, False, ListaBancos, UtilizadorLog)
                serviceBancos.ApagaFicheiroBanco(DTFich.PK_FicheiroBanco, UtilizadorLog)
                'Criar ficheiro de novo
                DTFich = serviceBancos.DaFicheiroBanco(1, Ano, MesParaCorrecao, False, ListaBancos, UtilizadorLog)

            End If

            Return Res
        End Function

#End Region

#End Region

#Region "Email - Alteração BDs"

#Region "CheckAlteracoesFeitasPorUtilizadorAndSendEmail_Pessoal_Contab"

        ''' <summary>
        ''' Creates an unstarted Task and starts it, so the caller returns at once. The Catch covers
        ''' only creating and starting the task; errors inside the task body are handled by the
        ''' private routine's own Try.
        ''' </summary>
        Public Sub CheckAlteracoesFeitasPorUtilizadorAndSendEmail_Pessoal_Contab(key As String)
            Try
                Dim tc As System.Threading.Tasks.Task = New System.Threading.Tasks.Task(Sub()
                                                                                            'Identificado por 17-02-2022
                                                                                            'Verificar problema alterar Contas owner
                                                                                            Dim LBDs As List(Of BdItem) = {BdItem.Pessoal, BdItem.Contabilidade}.ToList()
                                                                                            Dim service As New ContabilidadeService
                                                                                            ' The extra accounting database is checked only when
                                                                                            ' ContabilidadeService reports that it is in use.
                                                                                            ' Otherwise only the Pessoal and Contabilidade
                                                                                            ' databases are searched.
                                                                                            If service.CheckUsaGalmelioContabilidade() Then
                                                                                                LBDs.Add(BdItem.ContabilidadeNova) '=> Nova BD FinanceAccounting
                                                                                            End If

                                                                                            ' Passes a fixed search prefix, a fixed date window
                                                                                            ' and a fixed recipient list to the change-summary
                                                                                            ' routine.
                                                                                            CheckAlteracoesFeitasPorUtilizadorAndSendEmail(LBDs, "I9_", New Date(2024, 2, 22, 23, 59, 0), New Date(2024, 2, 25, 23, 59, 0), {"suporte@fornecedor.example"})
                                                                                        End Sub)
                tc.Start()
            Catch ex As Exception
                Dim dService As New TabelasGeraisService
                dService.SaveRegistoLOG(Date.Now.Year, "CheckAlteracoesFeitasPorUtilizadorAndSendEmail_1", ex.ToString(), Nothing, "Global.asax")
            End Try
        End Sub

#End Region

#Region "CheckAlteracoesFeitasPorUtilizadorAndSendEmail_Pessoal_Contab_Acessos"

        ''' <summary>
        ''' Follows the same background pattern as the changes check, but searches access records
        ''' for a fixed value over a fixed window.
        ''' </summary>
        Public Sub CheckAlteracoesFeitasPorUtilizadorAndSendEmail_Pessoal_Contab_Acessos(key As String)
            Try
                Dim tc As System.Threading.Tasks.Task = New System.Threading.Tasks.Task(Sub()

                                                                                            Dim ValorPesquisa As String = "I9_AnaPereira"
                                                                                            CheckAlteracoesFeitasPorUtilizadorAndSendEmail_Acessos(ValorPesquisa, New Date(2024, 2, 18, 23, 59, 0), New Date(2024, 2, 25, 23, 59, 0), {"suporte@fornecedor.example"})
                                                                                        End Sub)
                tc.Start()
            Catch ex As Exception
                Dim dService As New TabelasGeraisService
                dService.SaveRegistoLOG(Date.Now.Year, "CAFPUendEmail_Pessoal_Contab_Acessos", ex.ToString(), Nothing, "Global.asax")
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Writes one formatted line per change found. If the query result is invalid, the body
        ''' carries the error message and is still sent. If the result is valid but empty, no email
        ''' is sent.
        ''' </summary>
        Private Sub CheckAlteracoesFeitasPorUtilizadorAndSendEmail(bds As List(Of BdItem), CampoPesquisa As String, DataInicio As Date, DataFim As Date, ByVal emailsTo As String())
            Try
                Dim escola As New Escola(1)
                Dim body As New System.Text.StringBuilder()
                Dim Enviaemail As Boolean = True

                ' Errors raised here or during sending are caught below and logged under the year
                ' of the current date.
                Dim vr As ValidationResult(Of List(Of TabelasGeraisService.HelperAlteracoesBD)) = New TabelasGeraisService().CheckAlteracoesFeitasPorUtilizador(bds, CampoPesquisa, DataInicio, DataFim)
                If (vr.IsValid) Then
                    If vr.ResultObject IsNot Nothing AndAlso vr.ResultObject.Any Then
                        For Each Item In vr.ResultObject
                            body.AppendFormat("{0}-{1} - CreatedBy:{2}; CreatedOn:{3}; ModifiedBy:{4}; ModifiedOn:{5}", New Object() {Item.BD, Item.Tabela, Item.CreatedBy, Item.CreatedOn, Item.ModifiedBy, Item.ModifiedOn})
                            body.AppendLine()
                        Next
                    Else
                        Enviaemail = False
                    End If
                Else
                    body.AppendLine("ERRO: " & vr.Message)
                End If

                If Enviaemail Then
                    Dim emailService As New GalmelioDal.Utils.EmailService
                    emailService.Send("I9 - Alterações BD - " & escola.NomeEscolaImpressao, body.ToString(), emailsTo)
                End If

            Catch ex As Exception
                Dim dService As New TabelasGeraisService
                dService.SaveRegistoLOG(Date.Now.Year, "CheckAlteracoesFeitasPorUtilizadorAndSendEmail_3", ex.ToString(), Nothing, "Global.asax")
            End Try
        End Sub
        ''' <summary>
        ''' Mirrors the changes routine but calls the access query. It applies the same rules: an
        ''' invalid result emails the error, and a valid empty result sends nothing.
        ''' </summary>
        Private Sub CheckAlteracoesFeitasPorUtilizadorAndSendEmail_Acessos(ValorPesquisa As String, DataInicio As Date, DataFim As Date, ByVal emailsTo As String())
            Try
                Dim escola As New Escola(1)
                Dim body As New System.Text.StringBuilder()
                Dim Enviaemail As Boolean = True

                Dim vr As ValidationResult(Of List(Of TabelasGeraisService.HelperAlteracoesBD)) = New TabelasGeraisService().CheckAlteracoesFeitasPorUtilizador_Acessos(ValorPesquisa, DataInicio, DataFim)
                If (vr.IsValid) Then
                    If vr.ResultObject IsNot Nothing AndAlso vr.ResultObject.Any Then
                        For Each Item In vr.ResultObject
                            body.AppendFormat("{0}-{1} - CreatedBy:{2}; CreatedOn:{3}; DataEntrada:{4}; DataSaida:{5}", New Object() {Item.BD, Item.Tabela, Item.CreatedBy, Item.CreatedOn, Item.ModifiedBy, Item.ModifiedOn})
                            body.AppendLine()
                        Next
                    Else
                        Enviaemail = False
                    End If
                Else
                    body.AppendLine("ERRO: " & vr.Message)
                End If

                If Enviaemail Then
                    Dim emailService As New GalmelioDal.Utils.EmailService
                    emailService.Send("I9 - Acessos - " & escola.NomeEscolaImpressao, body.ToString(), emailsTo)
                End If

            Catch ex As Exception
                Dim dService As New TabelasGeraisService
                dService.SaveRegistoLOG(Date.Now.Year, "CheckAlteracoesFeitasPorUtilizadorAndSendEmail_Acessos", ex.ToString(), Nothing, "Global.asax")
            End Try
        End Sub

#End Region

#Region "Garredex - Fica no site antigo"

        ''' <summary>
        ''' Starts the endpoint check on a background Task; failures to start it are logged here.
        ''' </summary>
        Public Sub CheckEscolaComSiteAntigo_GARREDEX(key As String)
            Try
                Dim tc As System.Threading.Tasks.Task = New System.Threading.Tasks.Task(Sub()
                                                                                            'Identificado por 16-06-2022
                                                                                            CheckEscolaComSiteAntigo_GARREDEX_EnviaMail({"suporte@fornecedor.example"})
                                                                                        End Sub)
                tc.Start()
            Catch ex As Exception
                Dim dService As New TabelasGeraisService
                dService.SaveRegistoLOG(Date.Now.Year, "EscolaComSiteAntigo_GARREDEX", ex.ToString(), Nothing, "Global.asax")
            End Try
        End Sub

        ''' <summary>
        ''' Returns early unless the SIGA export flag both has a value and is True.
        ''' </summary>
        Private Sub CheckEscolaComSiteAntigo_GARREDEX_EnviaMail(ByVal emailsTo As String())
            Try
                Dim escola As New Escola(1)
                Dim config As New Config(1)

                If config.ExportaDadosParaSIGAHasValue = False Then
                    Exit Sub
                End If

                If config.ExportaDadosParaSIGA = False Then
                    Exit Sub
                End If

                ' An email is sent only when the faults endpoint begins with the configured
                ' prefix, compared case-insensitively through UCase. The email body is the
                ' endpoint itself.
                Dim Enviaemail As Boolean = False

                'Eventualmente fazer em CG=================================================================
                If UCase(config.EndPointSigaFaltas).StartsWith(UCase("https://api.siga.garredex.pt/externalmanagement")) Then
                    Enviaemail = True
                End If
                '=========================================================================================

                If Enviaemail Then
                    Dim emailService As New GalmelioDal.Utils.EmailService
                    emailService.Send("Garredex Site antigo - " & escola.NomeEscolaImpressao, config.EndPointSigaFaltas, emailsTo)
                End If

            Catch ex As Exception
                Dim dService As New TabelasGeraisService
                dService.SaveRegistoLOG(Date.Now.Year, "CheckEscolaComSiteAntigo_GARREDEX_EnviaMail", ex.ToString(), Nothing, "Global.asax")
            End Try
        End Sub

#End Region

#Region "Atualizar Codigos Escola (importado dos acessos) - TempoServico"

        ''' <summary>
        ''' Each dictionary key is a school description and its value is the code to store. Every
        ''' PessoalTempoServico row whose Escola equals the key is updated, one UPDATE per key. An
        ''' empty dictionary changes nothing.
        ''' </summary>
        Public Sub UpdateCodigosEscola_TempoServico(ByVal DictNomesCodigos As Dictionary(Of String, String), ByVal UtilizadorLog As String)
            Dim SQLUpdate As String
            Dim DB As BdItem = BdItem.Pessoal
            For Each KeyNome As String In DictNomesCodigos.Keys
                SQLUpdate = "UPDATE PessoalTempoServico SET CodigoEscolaME = @Codigo, ModifiedON = GETDATE(), ModifiedBy = @Utilizador WHERE (Escola = @Escola)"
                SQL.X(DB, SQLUpdate, SQL.Parameter("Codigo", DictNomesCodigos(KeyNome)),
                                     SQL.Parameter("Escola", KeyNome),
                                     SQL.Parameter("Utilizador", UtilizadorLog))
            Next
        End Sub

        ''' <summary>
        ''' Returns (NUMPROC, Nome, S/N, AnoDescricao) for the service-time rows of one school
        ''' description, ordered by name.
        ''' </summary>
        Public Function GetPessoalRegistos_TempoServico(ByVal DescricaoEscola As String) As List(Of Tuple(Of Integer, String, String, String))
            Dim Res As New List(Of Tuple(Of Integer, String, String, String))

            ' Column and table names come from the data-layer metadata, so the query follows the
            ' schema names defined there.
            Dim SQLSelect As String = "SELECT " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " _
                                       & GalmelioDal.DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & " "
            SQLSelect += "FROM " & Tables.PessoalTempoServico & " INNER JOIN "
            SQLSelect += Tables.Pessoal & " ON " & GalmelioDal.DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            SQLSelect += "WHERE (" & GalmelioDal.DALPESSOAL.PessoalTempoServico.EscolaColumn.QualifiedName & ") = @Escola "
            SQLSelect += "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

            Dim dt As DataTable = SQL.Q(BdItem.Pessoal, SQLSelect, SQL.Parameter("Escola", DescricaoEscola))
            For Each row As DataRow In dt.Rows
                ' Docente is normalised: anything other than a trimmed "S", including a missing
                ' value, becomes "N".
                Res.Add(Tuple.Create(row.Try("NUMPROC", 0), row.Try("Nome", ""), If(Trim(row.Try("Docente", "")) = "S", "S", "N"), row.Try("AnoDescricao", "")))
            Next
            Return Res
        End Function

#End Region

    End Class
End Namespace
