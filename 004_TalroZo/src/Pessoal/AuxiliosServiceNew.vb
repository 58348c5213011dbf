' Recalculates February IRS (income tax) withholding for a list of staff. Each person's January
' salary is reloaded and its IRS entry recomputed, and any gap between the stored and recomputed
' January amounts is carried into February, which is then saved and logged; afterwards the
' February bank transfer file is rebuilt. A second routine compares stored and freshly calculated
' Social Security day counts for teachers in 2019. VencimentosService does the loading,
' calculation and saving, and BancosService and SegurancaSocialService handle the files. Both
' functions return a list of DTOValidadorDadosFunc, and only the Social Security check adds
' entries to it.
Imports InovarDal.DALPESSOAL
Imports InovarDal
Imports i9.Services.CredentialManager
Imports System.Data.SqlClient

Imports System.Web
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Enums
Imports RestSharp
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions

Namespace Pessoal
    Partial Public Class AuxiliosServiceNew

#Region "Recalcula IRS de JANEIRO para FEVEREIRO"

        ''' <summary>
        ''' Works per February salary row, so staff in ListaFKPessoal with no February record for
        ''' Ano are never touched; PBar may be Nothing, and every progress call is guarded.
        ''' </summary>
        Public Function Recalcula_IRS_JaneiroParaFevereiro(IDEscola As Integer, Ano As Integer, MesJaneiro As Integer, _
                                        MesFevereiro As Integer, ListaFKPessoal As List(Of Integer), LogUtilizadorIP As String, _
                                        PBar As MilaLia.Core.[Shared].ProgressReporter, NIFEscola As String) As List(Of DTOValidadorDadosFunc)
            Dim ListaDebug As New List(Of DTOValidadorDadosFunc)
            Dim TabelasService As New TabelasGeraisService
            Dim VencimentosService As New VencimentosService
            Dim UtilVencimentosService As New UtilVencimentosService
            Dim UtilService As New Global.TalroZo.GLOBAL_.UtilService
            ' The same label is passed to every salary load, save, log entry and bank-file
            ' deletion, so all records written by one run share it; Ano appears twice in it.
            Dim NomeOperacao As String = "Auxilio Recalculo IRS JAN " & Ano & " Para FEV " & Ano & ""
            ' Read once and passed unchanged to every load and save in the loop.
            Dim EscolaUsaMultiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

            Dim query As String = "SELECT PK_Vencimento, FK_Pessoal, HorarioSemanal, TotalAbonos, TaxaIRSVencimento, FonteFinanciamento, Actividade, Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC "
            query = query & "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            query = query & "WHERE (Ano = @Ano) AND (Mes = @MesFevereiro) "
            ' Staff ids are inlined through BuildIN, while Ano and the February month go in as SQL
            ' parameters.
            query = query & "AND (FK_Pessoal IN " & Global.TalroZo.GLOBAL_.UtilService.BuildIN(ListaFKPessoal, "") & ") "

            Dim DT As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter(Of Integer)("Ano", Ano), New SqlParameter() {SQL.Parameter(Of Integer)("MesFevereiro", MesFevereiro)})
            Dim TotalItens As Integer = DT.Rows.Count
            ' The range is 1 to count+1 and the counter starts at 1, so with 3 rows the bar spans
            ' 1..4 and reports 1, 2, 3 as "(1 de 3)" to "(3 de 3)".
            If Not PBar Is Nothing Then
                PBar.SetMinMax(1, TotalItens + 1)
            End If
            Dim ContaItens As Integer = 1
            For Each Dr As DataRow In DT.Rows
                ' TryGetValue falls back to the given default (0, 0.0 or an empty string) for each
                ' column read here.
                Dim PK_Pessoal As Integer = UtilService.TryGetValue(Dr("FK_Pessoal"), 0)
                Dim Fonte_Financiamento As Integer = UtilService.TryGetValue(Dr("FonteFinanciamento"), 0)
                Dim Actividade As Integer = UtilService.TryGetValue(Dr("Actividade"), 0)
                Dim HorarioSemanal As Double = UtilService.TryGetValue(Dr("HorarioSemanal"), 0.0)
                Dim Total_Abonos As Double = UtilService.TryGetValue(Dr("TotalAbonos"), 0.0)
                Dim PK_Vencimento_Fevereiro As Integer = UtilService.TryGetValue(Dr("PK_Vencimento"), 0)
                Dim _e As String = UtilService.TryGetValue(Dr("Docente"), "")
                ' Only a trimmed value of exactly "S" marks a teacher; the flag is later passed to
                ' SaveVencimento.
                Dim IsDocente As Boolean = IIf(Trim(_e) = "S", True, False)

                If Not PBar Is Nothing Then
                    PBar.ReportProgress(ContaItens, Dr.Try(Of String)("NUMPROC", "0") & " - " & Dr.Try(Of String)("Nome", "") & " (" & ContaItens & " de " & TotalItens & ")")
                End If
                ContaItens = ContaItens + 1

                'Tenho de ir buscar o PK_Vencimento de Janeiro, para poder sempre calcular o IRS como se fosse janeiro
                Dim PK_VencimentoJaneiro As Integer = UtilVencimentosService.DaPKVencimento(IDEscola, PK_Pessoal, Ano, MesJaneiro, Fonte_Financiamento)

                ' With no January salary for the same funding source there is nothing to compare,
                ' so this person's February record is left as it was.
                If PK_VencimentoJaneiro = 0 Then
                    Continue For
                End If

                'Vou simular o vencimento, tal como ele estaria em janeiro
                Dim VencimentoFunc As DTOVencimento = VencimentosService.DaVencimentoFuncionario(1, PK_Pessoal, Ano, MesJaneiro, Fonte_Financiamento, Actividade, HorarioSemanal, _
                                                        True, NomeOperacao, PK_VencimentoJaneiro, "", EscolaUsaMultiMoeda, -1, False, 0, NIFEscola, False)

                'Se o desconto de IRS foi alterado vou ter que voltar a calcular
                Dim _DescontoIRSJaneiro As Double = 0
                Dim _DescontoIRSJaneiro_Novo As Double = 0
                Dim Houve_alteracao_IRS As Boolean = False
                Dim DescontoIRSFevereiro As DTOVencimentoDesconto = Nothing
                Dim DescontoIRSJaneiro As DTOVencimentoDesconto = Nothing

                ' Each IRS entry (type 5) is compared with the recomputed value, but the
                ' recomputation runs only for the first one because of the Nothing check below.
                ' Any single mismatch is enough to set the flag.
                For Each _Desc As DTOVencimentoDesconto In VencimentoFunc.Vencimentos_Descontos
                    Select Case _Desc.Tipo_Desconto
                        Case 5 '06 IRS
                            _DescontoIRSJaneiro = _Desc.Valor_Desconto
                            If DescontoIRSJaneiro Is Nothing Then
                                'Aqui vou calcular o IRS para saber se esta correto
                                DescontoIRSJaneiro = VencimentosService.CalculaDesconto_IRS(PK_VencimentoJaneiro, 1, PK_Pessoal, Ano, MesJaneiro, _
                                   VencimentoFunc.Vencimentos_DadosFunc.Vencimento_Horario, _
                                   VencimentoFunc.Vencimentos_DadosFunc.Vencimento_Horario, _
                                   VencimentoFunc.Vencimentos_Abonos, VencimentoFunc.Vencimento_RubricaPrincipal, _
                                   VencimentoFunc.Vencimento_SFN, VencimentoFunc.Vencimento_CessacaoFunc, Nothing, Nothing, 0, VencimentoFunc)
                            End If

                            _DescontoIRSJaneiro_Novo = DescontoIRSJaneiro.Valor_Desconto

                            If _DescontoIRSJaneiro <> _DescontoIRSJaneiro_Novo Then
                                Houve_alteracao_IRS = True
                            End If
                    End Select
                Next

                'Fevereiro
                Dim VencimentoFunc_Fevereiro As DTOVencimento = Nothing
                ' February is loaded and adjusted only when January's IRS changed; otherwise
                ' nothing is written for this person.
                If Houve_alteracao_IRS = True Then

                    ' Loads the existing February record through its own PK_Vencimento, so the
                    ' save below updates that record.
                    VencimentoFunc_Fevereiro = VencimentosService.DaVencimentoFuncionario(1, PK_Pessoal, Ano, MesFevereiro, Fonte_Financiamento, _
                                Actividade, HorarioSemanal, _
                                True, NomeOperacao, PK_Vencimento_Fevereiro, "", EscolaUsaMultiMoeda, -1, False, 0, NIFEscola, False)

                    ' This is the IRS entry from the January salary as loaded, before
                    ' recomputation; it is set against the recomputed entry component by
                    ' component.
                    Dim DescontoIRSFevereiroORG As DTOVencimentoDesconto = VencimentoFunc.Vencimentos_Descontos.FirstOrDefault(Function(x) x.Tipo_Desconto = 5)
                    DescontoIRSFevereiro = VencimentoFunc_Fevereiro.Vencimentos_Descontos.FirstOrDefault(Function(x) x.Tipo_Desconto = 5)
                    Dim DescontoIRSJaneiroORG As DTOVencimentoDesconto = DescontoIRSJaneiro

                    ' Each dd is loaded minus recomputed January value. Example: loaded
                    ' Desconto_Ano 120, recomputed 100 gives dd1 = 20, so January withheld 20 too
                    ' much and February will withhold 20 less.
                    Dim dd1 As Double = DescontoIRSFevereiroORG.DTO_DescIRS.Desconto_Ano - DescontoIRSJaneiroORG.DTO_DescIRS.Desconto_Ano
                    Dim dd2 As Double = DescontoIRSFevereiroORG.DTO_DescIRS._DescontoSubFerias - DescontoIRSJaneiroORG.DTO_DescIRS._DescontoSubFerias
                    Dim dd3 As Double = DescontoIRSFevereiroORG.DTO_DescIRS._DescontoSubNatal - DescontoIRSJaneiroORG.DTO_DescIRS._DescontoSubNatal
                    Dim dd4 As Double = DescontoIRSFevereiroORG.DTO_DescIRS.Desconto_Pensoes - DescontoIRSJaneiroORG.DTO_DescIRS.Desconto_Pensoes
                    Dim dd5 As Double = DescontoIRSFevereiroORG.DTO_DescIRS.Desconto_AnoAnterior - DescontoIRSJaneiroORG.DTO_DescIRS.Desconto_AnoAnterior
                    Dim dd6 As Double = DescontoIRSFevereiroORG.DTO_DescIRS._DescontoTrabSuplementar - DescontoIRSJaneiroORG.DTO_DescIRS._DescontoTrabSuplementar
                    Dim dd7 As Double = DescontoIRSFevereiroORG.DTO_DescIRS._DescontoTrabSuplementarAA - DescontoIRSJaneiroORG.DTO_DescIRS._DescontoTrabSuplementarAA

                    '---- 06 - IRS
                    If dd1 <> 0 Then
                        ' Subtracting a positive dd lowers February and a negative one raises it.
                        ' Example: February 110 minus dd1 20 gives 90; February 15 minus 20 gives
                        ' -5, which is clamped to 0.
                        DescontoIRSFevereiro.DTO_DescIRS.Desconto_Ano -= dd1
                        If DescontoIRSFevereiro.DTO_DescIRS.Desconto_Ano < 0 Then DescontoIRSFevereiro.DTO_DescIRS.Desconto_Ano = 0
                    End If

                    ' Same correction for the holiday-subsidy share.
                    If dd2 <> 0 Then
                        DescontoIRSFevereiro.DTO_DescIRS._DescontoSubFerias -= dd2
                        If DescontoIRSFevereiro.DTO_DescIRS._DescontoSubFerias < 0 Then DescontoIRSFevereiro.DTO_DescIRS._DescontoSubFerias = 0
                    End If

                    ' Same correction for the Christmas-subsidy share.
                    If dd3 <> 0 Then
                        DescontoIRSFevereiro.DTO_DescIRS._DescontoSubNatal -= dd3
                        If DescontoIRSFevereiro.DTO_DescIRS._DescontoSubNatal < 0 Then DescontoIRSFevereiro.DTO_DescIRS._DescontoSubNatal = 0
                    End If

                    ' Same correction for the pensions share.
                    If dd4 <> 0 Then
                        DescontoIRSFevereiro.DTO_DescIRS.Desconto_Pensoes -= dd4
                        If DescontoIRSFevereiro.DTO_DescIRS.Desconto_Pensoes < 0 Then DescontoIRSFevereiro.DTO_DescIRS.Desconto_Pensoes = 0
                    End If

                    ' Same correction for the previous-year share.
                    If dd5 <> 0 Then
                        DescontoIRSFevereiro.DTO_DescIRS.Desconto_AnoAnterior -= dd5
                        If DescontoIRSFevereiro.DTO_DescIRS.Desconto_AnoAnterior < 0 Then DescontoIRSFevereiro.DTO_DescIRS.Desconto_AnoAnterior = 0
                    End If

                    ' Same correction for the supplementary-work share.
                    If dd6 <> 0 Then
                        DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementar -= dd6
                        If DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementar < 0 Then DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementar = 0
                    End If

                    ' Same correction for the previous-year supplementary-work share. The February
                    ' IRS Valor_Desconto is then rebuilt as the floor of all seven components,
                    ' e.g. 90 + 10.75 gives 100.
                    If dd7 <> 0 Then
                        DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementarAA -= dd7
                        If DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementarAA < 0 Then DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementarAA = 0
                    End If

                    '---------------
                    DescontoIRSFevereiro.Valor_Desconto = Math.Floor(DescontoIRSFevereiro.DTO_DescIRS.Desconto_Ano + DescontoIRSFevereiro.DTO_DescIRS._DescontoSubFerias + _
                        DescontoIRSFevereiro.DTO_DescIRS._DescontoSubNatal + _
                        DescontoIRSFevereiro.DTO_DescIRS.Desconto_Pensoes + DescontoIRSFevereiro.DTO_DescIRS.Desconto_AnoAnterior + _
                        DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementar + DescontoIRSFevereiro.DTO_DescIRS._DescontoTrabSuplementarAA)

                End If

                ' Totals are redone from every February deduction so the new IRS value flows into
                ' Total_Descontos and Total_Receber before saving.
                If Houve_alteracao_IRS = True Then
                    Dim TotalDescontos As Double = 0
                    For Each _Desc As DTOVencimentoDesconto In VencimentoFunc_Fevereiro.Vencimentos_Descontos
                        TotalDescontos += _Desc.Valor_Desconto
                    Next
                    ' Example: abonos 1500.456 and deductions 300.2 give 1200.256, which rounds to
                    ' 1200.26.
                    Dim TotalReceber As Double = Math.Round(VencimentoFunc_Fevereiro.Vencimentos_DadosFunc.Total_Abonos - TotalDescontos, 2)
                    VencimentoFunc_Fevereiro.Vencimentos_DadosFunc.Total_Descontos = Math.Round(TotalDescontos, 2)
                    VencimentoFunc_Fevereiro.Vencimentos_DadosFunc.Total_Receber = TotalReceber

                    ' The save comes before the log entry, and the log records the February
                    ' PK_Vencimento and the person's name.
                    VencimentosService.SaveVencimento(1, NomeOperacao, IsDocente, True, VencimentoFunc_Fevereiro, False, LogUtilizadorIP, _
                          EscolaUsaMultiMoeda, False, NIFEscola, False, 0)

                    TabelasService.SaveRegistoLOG(Ano, UCase(NomeOperacao), "Recalculou_vencimento_PK:" & VencimentoFunc_Fevereiro.Vencimentos_DadosFunc.PK_Vencimento & " ## Nome:" & VencimentoFunc_Fevereiro.Vencimentos_DadosFunc.Nome_Pessoal & "", Nothing, LogUtilizadorIP)
                End If
            Next

            'Vou ter que atualizar o FicheiroBanco
            If ListaFKPessoal.Count > 0 Then
                ' The bank file is rebuilt whenever the input list is not empty, even if no salary
                ' changed in the loop.
                Dim BancosService As New BancosService
                'Vencimento de Fevereiro !!!
                Dim IDFicheiroBanco As Integer = BancosService.DaIDFicheiroBanco(IDEscola, Ano, MesFevereiro)
                Dim ReferenciaEnt As String = ""
                Dim NIBEscola As String = ""
                Dim Dt_Transferencia As Date = Nothing

                ' Reference, NIB and transfer date are read from the existing file before it is
                ' deleted, because the recalculation below does not supply them.
                Dim FB As New InovarDal.DALPESSOAL.FicheiroBanco(IDFicheiroBanco)
                ReferenciaEnt = FB.ReferenciaEscolaBanco
                NIBEscola = FB.NIBEscola
                Dt_Transferencia = FB.DataTransferencia
                BancosService.ApagaFicheiroBanco(IDFicheiroBanco, NomeOperacao)

                ' Recomputes the file's values from the salaries just saved.
                BancosService.CalculaValoresFicheiroBanco(IDEscola, Ano, MesFevereiro, LogUtilizadorIP)
                ' The saved reference, NIB and date are put back only when a file existed
                ' beforehand.
                If IDFicheiroBanco <> 0 Then BancosService.RepoeDadosFicheiroBanco(IDEscola, Ano, MesFevereiro, ReferenciaEnt, NIBEscola, Dt_Transferencia, LogUtilizadorIP)
            End If

            Return ListaDebug
        End Function

        ''' <summary>
        ''' Checks the 2019 Social Security file for the given month and returns one entry per
        ''' teacher line whose stored day count has no calculated counterpart or disagrees with it.
        ''' </summary>
        Public Function CheckDiasSSFicheiroDocentes_2019(Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim ListaDebug As New List(Of DTOValidadorDadosFunc)
            Dim SegurancaSocialService As New SegurancaSocialService
            ' With no Social Security file for that month there is nothing to compare, so an empty
            ' list comes back.
            Dim IDFicheiroSS As Integer = SegurancaSocialService.DaIDFicheiroSS(1, 2019, Mes)
            If IDFicheiroSS = 0 Then Return ListaDebug
            ' Builds the set of teacher ids (Docente = 'S') used to filter the file lines.
            Dim QuerySql As String = "SELECT " & InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            QuerySql += "FROM " & InovarDal.DALPESSOAL.Tables.Pessoal & " "
            QuerySql += "WHERE (" & InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
            Dim DT As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QuerySql, SQL.EmptyParam)
            Dim ListaPessoal As List(Of Integer) = DT.ColumnAsList("Pk_Pessoal")

            ' The stored file lines are set against values recalculated from current data, for the
            ' same month.
            Dim ListaSS As List(Of DTOLinhaFicheiroSS) = SegurancaSocialService.DaFicheiroSS(1, 2019, Mes, True, True, "CheckDiasSSFicheiroDocentes_2019", False).FicheiroSS_Valores
            Dim Lista_Calculado As List(Of DTOLinhaFicheiroSS) = SegurancaSocialService.CalculaValoresFicheiroSS(1, 2019, Mes, True, False)
            ' Lines of non-teachers are skipped.
            For Each _l In ListaSS
                If Not ListaPessoal.Contains(_l.FK_Pessoal) Then
                    Continue For
                End If
                ' The key sent back with each entry holds reference period, remuneration code and
                ' sign; the match below also uses person and funding source.
                Dim Chave As String = _l.AnoMes_Referencia & "##" & _l.Sigla_NaturezaRemun & "##" & _l.Sinal_Remuneracao
                ' Uses `And`, so every condition is evaluated; a calculated line must agree on all
                ' five fields to count as the same line.
                Dim _CalculadoDiasSS As DTOLinhaFicheiroSS = Lista_Calculado.FirstOrDefault(Function(x) x.FK_Pessoal = _l.FK_Pessoal And x.AnoMes_Referencia = _l.AnoMes_Referencia And x.Sigla_NaturezaRemun = _l.Sigla_NaturezaRemun And x.Fonte_Financiamento = _l.Fonte_Financiamento And x.Sinal_Remuneracao = _l.Sinal_Remuneracao)

                ' No calculated line: the stored days are reported with 0 as the calculated count.
                ' Example: stored 30 and no match gives 30 and 0.
                If _CalculadoDiasSS Is Nothing Then
                    ListaDebug.Add(New DTOValidadorDadosFunc(0, _l.FK_Pessoal, _l.Numero_Processo, _l.Nome_Beneficiario, True, _l.Numero_Dias, 0, 0, Chave))
                ElseIf _l.Numero_Dias <> _CalculadoDiasSS.Numero_Dias Then
                    ' Both counts are reported when they differ, e.g. stored 30 against calculated
                    ' 22.
                    ListaDebug.Add(New DTOValidadorDadosFunc(0, _l.FK_Pessoal, _l.Numero_Processo, _l.Nome_Beneficiario, True, _l.Numero_Dias, _CalculadoDiasSS.Numero_Dias, 0, Chave))
                End If
            Next
            Return ListaDebug
        End Function

#End Region

    End Class
End Namespace
