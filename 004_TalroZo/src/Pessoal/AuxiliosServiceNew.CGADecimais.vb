' Finds employees whose CGA situation 58 row for a month has a fractional number of days, merges
' that row with the code 58 line already on the employee's salary, and writes the merged values
' back. GetVencimentosCGA_Cod58_Decimais only reads, and returns one DTOLinhaFicheiroCGA per
' employee with the old and new days and amounts. UpdateVencimentosCGA_Cod58_Decimais takes that
' list for the same Ano and Mes. For each line it saves the values, deletes the superseded query
' row, and recalculates the CGA discount and the salary totals. If asked, it then rebuilds the
' month's salary sheets, discount guides, fund requisitions, spending plans, and CGA and bank
' files.
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports Microsoft.VisualStudio.TextTemplating
Imports TalroZo.GLOBAL_
Imports System.Web
Imports MilaLia.E360WsProxy
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_.UtilService
Imports MilaLia.Utilizadores
Imports InovarDal.DALPESSOAL.VencimentosService
Imports InovarDal.DALPESSOAL.UtilVencimentosService
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.VencimentosService
Imports TalroZo.GLOBAL_.UtilVencimentosService
Imports TalroZo.GLOBAL_.RequisicaoFundosService
Imports System.Runtime.CompilerServices
Imports TalroZo.GLOBAL_.FFService
Imports log4net


Namespace Pessoal
Partial Public Class AuxiliosServiceNew


    ''' <summary>
    ''' Builds the merge proposal without writing anything. An employee gives an output line only
    ''' when the first of their rows has fractional days and their loaded salary holds a code 58 CGA
    ''' line.
    ''' </summary>
    Function GetVencimentosCGA_Cod58_Decimais(IDEscola As Integer, Ano As Integer, Mes As Integer, PBar As MilaLia.Core.Shared.ProgressReporter) As List(Of DTOLinhaFicheiroCGA)

        Dim VService As New VencimentosService
        Dim UtilVService As New UtilVencimentosService

        Dim LSaida As New List(Of DTOLinhaFicheiroCGA)

        Dim _multimoeda = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

        ' Month codes are the month itself and the month with 2 to 5 put in front, joined as
        ' strings. Mes = 3 gives 3, 23, 33, 43 and 53, and Mes = 11 gives 11, 211, 311, 411 and
        ' 511.
        Dim LMeses = (From p In {Mes, CInt("2" & Mes), CInt("3" & Mes), CInt("4" & Mes), CInt("5" & Mes)}).ToList


        Dim SQL As String = "SELECT PK_VencimentoDescontoCGA, VencimentosDescontosCGA.FK_Vencimento AS PK_Vencimento, VencimentosDescontosCGA.NumeroDias, FK_Pessoal, FonteFinanciamento, Actividade, Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC "
        SQL &= ", VencimentosDescontosCGA.Remuneracao, VencimentosDescontosCGA.Desconto, VencimentosDescontosCGA.EntidadePatronal "
        SQL &= "FROM VencimentosDescontosCGA INNER JOIN "
        SQL &= "Vencimentos ON VencimentosDescontosCGA.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
        SQL &= "CodigosSituacaoCGA ON VencimentosDescontosCGA.FK_CodigoSituacaoCGA = CodigosSituacaoCGA.PK_CodigoSituacaoCGA INNER JOIN "
        SQL &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        ' The salary month may be any code in LMeses, but the CGA row's effect date must fall in
        ' Ano and Mes. Rows flagged InseriuRegistoManual are left out, and a null flag counts as
        ' not manual.
        SQL &= "WHERE (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes IN " & UtilService.BuildIN(LMeses, "") & ") AND (YEAR(VencimentosDescontosCGA.DataEfeito) = @Ano) AND (MONTH(VencimentosDescontosCGA.DataEfeito) = @Mes) "
        SQL &= "AND (CodigosSituacaoCGA.Codigo = '58') and (isnull(VencimentosDescontosCGA.InseriuRegistoManual,0)=0) "
        ' Grouping by every selected column collapses rows that the joins would repeat with
        ' identical values.
        SQL &= "GROUP BY PK_VencimentoDescontoCGA, VencimentosDescontosCGA.FK_Vencimento, VencimentosDescontosCGA.NumeroDias, FK_Pessoal, FonteFinanciamento, Actividade, Pessoal.Docente, Pessoal.Nome, Pessoal.NUMPROC "
        SQL &= ", VencimentosDescontosCGA.Remuneracao, VencimentosDescontosCGA.Desconto, VencimentosDescontosCGA.EntidadePatronal "
        SQL &= "ORDER BY Pessoal.Nome "

        Dim DTBVenc As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, _
                                                          Parameter("Ano", Ano), Parameter("Mes", Mes))

        ' Each employee is handled once. When an employee has several matching rows, only the
        ' first, with rows that have fractional days placed ahead, is used below.
        Dim LFuncionarios As List(Of Integer) = DTBVenc.ColumnAsList("FK_Pessoal").Distinct().ToList()
        Dim NumFuncionarios = LFuncionarios.Count

        ' The range is set from the count of distinct employees, but progress below advances only
        ' for employees that are processed.
        If PBar IsNot Nothing Then PBar.SetMinMax(1, NumFuncionarios + 1)
        Dim IProcessa = 1

        For Each idfunc In LFuncionarios

            ' OrderBy puts rows with fractional NumeroDias first and keeps the query's name order
            ' among rows with equal keys. Rows with 15 and 10.5 days come back as 10.5 first, so
            ' the fractional row decides the case.
            Dim rResult = DTBVenc.Select("FK_Pessoal = " & idfunc & "").OrderBy(Function(x) If(Math.Truncate(x.Try("NumeroDias", 0.0)) <> x.Try("NumeroDias", 0.0), 0, 1)).ToArray()
            Dim _pk_rubrica As Integer = rResult(0).Try("PK_VencimentoDescontoCGA", 0)
            Dim _fonteFinanciamento As Integer = rResult(0).Try("FonteFinanciamento", 0)
            Dim _funcDOC As String = rResult(0).Try("Docente", "")
            Dim _funcNome As String = rResult(0).Try("Nome", "")
            Dim _funcNumeroMecanografico As Integer = rResult(0).Try("NumProc", 0)
            Dim _FKVencimento As Integer = rResult(0).Try("PK_Vencimento", 0)
            Dim _NumeroDias As Double = rResult(0).Try("NumeroDias", 0.0)
            Dim _remuneracao As Double = rResult(0).Try("Remuneracao", 0.0)
            Dim _desconto As Double = rResult(0).Try("Desconto", 0.0)
            Dim _contribuicao As Double = rResult(0).Try("EntidadePatronal", 0.0)

            'para tratar dias fraccionados...Retirar automaticamente no pr√≥ximo acerto....

            If Math.Truncate(_NumeroDias) <> _NumeroDias Then

                ' Employees whose first row has whole days are passed over without progress or
                ' output.
                If PBar IsNot Nothing Then PBar.ReportProgress(IProcessa, _funcNumeroMecanografico & " - " & _funcNome & " (" & IProcessa & " de " & NumFuncionarios & ")")
                IProcessa += 1

                ' Loads the employee's salary for this month, tied to the salary key from the
                ' query row. Its discounts carry the CGA lines already stored for that salary.
                Dim RVenc = VService.DaVencimentoFuncionario(IDEscola, idfunc, Ano, Mes, 0, 0, 0, True, "", _FKVencimento, "", _multimoeda, 0, False, 0, "", False)

                Dim _DadosVencimento = RVenc.Vencimentos_DadosFunc

                Dim _rem_old As Double = 0.0
                Dim _desc_old As Double = 0.0
                Dim _cont_old As Double = 0.0
                Dim _NumeroDias_old As Double = 0.0

                ' Uses the first discount that has any CGA lines, and within it the situation 58
                ' line. If either is missing, the employee gives no output line.
                Dim _Rubrica As DTOVencimentoDesconto = RVenc.Vencimentos_Descontos.FirstOrDefault(Function(x) x.DTO_DescCGA.Count > 0)
                If _Rubrica Is Nothing Then Continue For
                Dim DescCGA As DTOVencimentoDescontoCGA = _Rubrica.DTO_DescCGA.FirstOrDefault(Function(x) x.FK_CodigoSituacao = 58)
                If DescCGA Is Nothing Then Continue For

                _NumeroDias_old = DescCGA.Numero_Dias
                _rem_old = DescCGA.Valor_Remuneracao
                _desc_old = DescCGA.Valor_Desconto
                _cont_old = DescCGA.Valor_Entidade

                ' Days are the stored line's days plus the query row's fractional days, capped at
                ' 30. For example, 19 + 10.5 stays 29.5, while 20 + 10.5 becomes 30.
                Dim _dias_mes As Double = _NumeroDias_old + _NumeroDias
                If _dias_mes > 30 Then _dias_mes = 30

                Dim _rem_mes As Double = _rem_old + _remuneracao


                ' Daily pay is Vencimento_Horario spread over a 30-day month. With 1500 and 29.5
                ' days this gives 50 × 29.5 = 1475.00, which replaces the summed remuneration
                ' whenever the two differ.
                Dim val_remdiario As Double = _DadosVencimento.Vencimento_Horario / 30.0
                Dim _rem_novo = UtilService.Arredonda(_dias_mes * val_remdiario, 2)


                'corrigir se o vencimento estiver errado
                If _rem_mes <> _rem_novo Then _rem_mes = _rem_novo

                ' The employee record is loaded only to read the employer CGA percentage.
                Dim FuncionarioCGA As New InovarDal.DALPESSOAL.Pessoal(idfunc)

                ' Both rates are stored as percentages and become fractions rounded to 5 places.
                ' The worker rate comes from DaValorDoDescontoFuncionario with 2 as its second
                ' argument.
                Dim _v_desc As Double = UtilService.Arredonda(UtilVService.DaValorDoDescontoFuncionario(idfunc, 2, Ano, Mes) / 100.0, 5)
                Dim _v_p As Double = UtilService.Arredonda(FuncionarioCGA.EntidadePatronalCGA / 100.0, 5)

                Dim _rem As Double = _rem_mes
                ' Worker and employer amounts are recomputed on the new remuneration rather than
                ' summed from the old ones. For example, 1475.00 at 0.11 gives 162.25.
                Dim _desc As Double = UtilService.Arredonda(_rem_mes * _v_desc, 2)
                Dim _cont As Double = UtilService.Arredonda(_rem_mes * _v_p, 2)


                ' The line carries the stored 58 line's key, effect date, movement code and
                ' situation, and the capped days beside the old days. It also carries the old and
                ' new amounts and the query row's fractional days. The last argument is the query
                ' row key, so the update step can tell the two rows apart.
                LSaida.Add(New DTOLinhaFicheiroCGA(DescCGA.PK_VencimentoDescontoCGA, _fonteFinanciamento, _FKVencimento, idfunc,
                                                       _funcNumeroMecanografico, _funcNome, "", DescCGA.FK_CodigoSituacao, DescCGA.Codigo_Situacao, "",
                                                       DescCGA.Data_Efeito, DescCGA.Codigo_Movimento, _dias_mes, _NumeroDias_old, 0.0, "", _rem_old, _desc_old,
                                                       _cont_old, 0.0, 0.0, 0.0, _rem, _desc, _cont, 0.0, 0.0, False, False, _NumeroDias, 0.0, _pk_rubrica))

            End If

        Next

        ' The list is empty when no employee has fractional days or when none has a matching code
        ' 58 line on the salary.
        Return LSaida

    End Function

    ''' <summary>
    ''' Writes back a list produced by GetVencimentosCGA_Cod58_Decimais for the same Ano and Mes.
    ''' RecalcularFicheiros decides whether dependent documents are rebuilt after the loop.
    ''' TratarDiasHorarioIncompleto is passed only to the salary sheet recalculation.
    ''' </summary>
    Sub UpdateVencimentosCGA_Cod58_Decimais(LVenc As List(Of DTOLinhaFicheiroCGA), Ano As Integer, Mes As Integer, UtilizadorLOG As String, RecalcularFicheiros As Boolean, TratarDiasHorarioIncompleto As Boolean, PBar As MilaLia.Core.Shared.ProgressReporter)

        'para atualizar os vencimentos com todas as rubricas de CGA dos funcionários deste ano e mes....

        Dim VService As New VencimentosService
        Dim UtilVService As New UtilVencimentosService
        Dim tgerService As New TabelasGeraisService

        ' This name is used as the log label for every save, delete and rebuild done here.
        Dim NomeLOG As String = "Auxilio Recalculo VencimentosCGA_Cod58_Decimais"
        Dim _multimoeda = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

        Dim NCount = LVenc.Count
        If PBar IsNot Nothing Then PBar.SetMinMax(1, NCount + 1)
        Dim IProcessa = 1

        ' This flag is set only when a line reaches the salary save. A run where every line was
        ' skipped earlier does not rebuild any document.
        Dim FoiRecalculadoCGA As Boolean = False

        For Each linha In LVenc


            If PBar IsNot Nothing Then PBar.ReportProgress(IProcessa, linha.Numero_Processo & " - " & linha.Nome_Beneficiario & " (" & IProcessa & " de " & NCount & ")")
            IProcessa += 1

            ' This key, the row from the query, is deleted once the line to update is found,
            ' unless it is that same line. The line to update uses the other key carried in the line.
            Dim _pk_rubrica As Integer = linha._Contribuicao123

            'ASTERISTICO 2020 - DUAS TABELAS COM AS RUBRICAS DE CGA -----------------------
            'APAGAR A LINHA DE VENCIMENTO CGA
            Dim SQL As String = "DELETE FROM VencimentosDescontosCGA WHERE PK_VencimentoDescontoCGA = @PKLinha58 "

            'GRAVAR DADOS VENCIMENTO CGA -------------------------------------------------------------
            Dim RubricaCGA As New VencimentosDescontosCGA(linha.PK_FicheiroCGAValor)
            ' If the line to update no longer exists, the employee is skipped. Nothing is
            ' deleted, and this employee does not count towards the rebuild.
            If RubricaCGA.IsNew Then Continue For
            ' When both keys are equal, the query row is the line being updated, so it is kept.
            If _pk_rubrica <> linha.PK_FicheiroCGAValor Then
                X(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("PKLinha58", _pk_rubrica))
            End If

            ' The merged days and the final remuneration, worker amount and employer amount
            ' overwrite the stored line.
            RubricaCGA.NumeroDias = linha.Numero_Dias
            RubricaCGA.Remuneracao = linha.Remuneracao_Final
            RubricaCGA.Desconto = linha.Quota_Final
            RubricaCGA.EntidadePatronal = linha.Contribuicao_Final
            RubricaCGA.Save(NomeLOG)

            'Recalcular a rubrica de vencimentos referente ao desconto para a CGA
            'RECALCULAR O DESCONTO----------------------------------------------
            'Para isso obter total de descontos cga e atualizar o valor do pr√≥prio desconto
            Dim _TotalDescontosCGA As Double = 0.0

            ' Sums every CGA row of this salary after the save, so the new values are included.
            SQL = "SELECT VencimentosDescontosCGA.Remuneracao, VencimentosDescontosCGA.Desconto, CodigosSituacaoCGA.Codigo "
            SQL &= "FROM VencimentosDescontosCGA INNER JOIN "
            SQL &= "Vencimentos ON VencimentosDescontosCGA.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
            SQL &= "CodigosSituacaoCGA ON VencimentosDescontosCGA.FK_CodigoSituacaoCGA = CodigosSituacaoCGA.PK_CodigoSituacaoCGA "
            SQL &= "WHERE (VencimentosDescontosCGA.FK_Vencimento = @FK_Vencimento) "

            Dim DTabVencDescCGA As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("FK_Vencimento", linha.FK_Vencimento))
            For Each rCGA As DataRow In DTabVencDescCGA.Rows
                ' Situation 81 rows add their Remuneracao, and every other code adds its Desconto.
                If rCGA.Try("Codigo", "") = "81" Then
                    _TotalDescontosCGA += rCGA.Try("Remuneracao", 0.0)

                Else

                    _TotalDescontosCGA += rCGA.Try("Desconto", 0.0)

                End If
            Next

            'OBTER PK DA RUBRICA DE VENCIMENTO
            SQL = "SELECT VencimentosDescontos.PK_VencimentoDesconto "
            SQL &= "FROM VencimentosDescontos INNER JOIN "
            SQL &= "Descontos ON VencimentosDescontos.FK_Desconto = Descontos.PK_Desconto "
            ' TipoDesconto = 4 finds the salary discount line that holds the CGA total. Without
            ' one, the loop moves on before the salary is recalculated, although the CGA line has
            ' already been saved.
            SQL &= "WHERE (Descontos.TipoDesconto = 4) AND (VencimentosDescontos.FK_Vencimento = @FK_Vencimento)"

            Dim DTabVencDesc As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("FK_Vencimento", linha.FK_Vencimento))
            If DTabVencDesc.Rows.Count = 0 Then Continue For


            ' If several lines match, only the first is updated.
            Dim Pk_Linha As Integer = DTabVencDesc.Rows(0).Try("PK_VencimentoDesconto", 0)
            Dim _rVencDesc As New InovarDal.DALPESSOAL.VencimentosDesconto(Pk_Linha)
            If _rVencDesc.IsNew Then Continue For

            _rVencDesc.Valor = UtilService.Arredonda(_TotalDescontosCGA, 2)
            _rVencDesc.Save(NomeLOG)

            'RECALCULAR VENCIMENTO
            Dim RVenc = VService.DaVencimentoFuncionario(1, linha.FK_Pessoal, Ano, Mes, linha.Fonte_Financiamento, 0, 0, True, "", linha.FK_Vencimento,
                                                         NomeLOG, _multimoeda, 0, False, 0, "", False)

            'TOTAIS DESCONTOS
            Dim _totalDescontos As Double = 0.0
            ' The salary is reloaded with the updated discount line and the line's fonte. Its
            ' discounts are summed and rounded to 2 places, and net pay is abonos minus that
            ' total, for example 1800.00 − 400.50 = 1399.50.
            For Each desc As DTOVencimentoDesconto In RVenc.Vencimentos_Descontos
                _totalDescontos += desc.Valor_Desconto
            Next
            RVenc.Vencimentos_DadosFunc.Total_Descontos = Arredonda(_totalDescontos, 2)

            'TOTAIS A RECEBER
            RVenc.Vencimentos_DadosFunc.Total_Receber = Arredonda(RVenc.Vencimentos_DadosFunc.Total_Abonos - RVenc.Vencimentos_DadosFunc.Total_Descontos, 2)

            'Gravar
            VService.SaveVencimento(1, NomeLOG, True, True, RVenc, False, NomeLOG, _multimoeda, False, "", False, 0)


            'Gravar Log
            'TABLE_LOG
            tgerService.SaveRegistoLOG(Ano, UCase(NomeLOG), "Recalculou_vencimento_PK:" & linha.FK_Vencimento & " ## Nome:" & linha.Nome_Beneficiario, Nothing,
                                       UtilizadorLOG)

            ' Reached only after the salary and the log entry were saved for this line.
            FoiRecalculadoCGA = True

        Next


        '------------------------------------------------------------------------------------------
        'SE tiver sido recalculado alguma rubrica da CGA, recalcular guias de pgto EF, folhas de vencimento, guias de descontos vencimento


        If FoiRecalculadoCGA AndAlso RecalcularFicheiros Then
            'Chamar a todos os Ficheiros e EF....
            'RECALCULAR FOLHAS DE VENCIMENTO
            'Obter fontes de financiamento que tenham Folhas de Vencimento Gravadas no ano/mes indicado
            Dim SQL As String = "SELECT distinct FonteFinanciamento "
            SQL &= "FROM FolhasVencimentos "
            ' Fontes are taken from sheets saved for Ano in Mes or in Mes with 2 to 4 put in front
            ' (5 is not included here). Mes = 3 gives 3, 23, 33 and 43.
            SQL &= "WHERE (Ano = @Ano) AND (Mes IN (" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & "))"
            Dim DTBFF As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("Ano", Ano))

            ' Each fonte appears once, so each sheet set is recalculated once.
            Dim LFF As List(Of Integer) = DTBFF.Distinct("FonteFinanciamento").ToList
            Dim UtilFFService As New UtilVencimentosFolhas
            For Each FF As Integer In LFF
                UtilFFService.RecalculaFolhasVencimentos(1, Ano, Mes, FF, False, True, TratarDiasHorarioIncompleto,
                                                         NomeLOG, New List(Of Integer), "")
            Next

            '---------------------------------------------------------------------------
            'ATUALIZAR GUIAS DE VENCIMENTO, SE NÃO TIVER PAGAS
            Dim FF_CGA = GetFF_111(Ano, "")

            Dim LGuiasDescontos As New List(Of Integer)
            'verificar se alguma guia foi paga
            Dim AllGPorPagar As Boolean = True
            ' Collects the CGA fonte's discount guides for the month. The first guide with a
            ' payment date ends the scan and leaves every guide unchanged.
            For Each rg As DTOGuiaDescontoVencimento In UtilFFService.DaGuiasDescontosVencimentos(1, Ano, Mes, FF_CGA, True)
                If rg.Data_Pagamento <> "" Then
                    AllGPorPagar = False
                    Exit For
                Else
                    LGuiasDescontos.Add(rg.PK_GuiaDescontoVencimento)
                End If
            Next

            If AllGPorPagar Then

                ' Only when no guide is paid are all collected guides deleted before new ones are
                ' made.
                For xcont = 0 To LGuiasDescontos.Count - 1
                    UtilFFService.ApagaGuiaDescontoVencimento(LGuiasDescontos(xcont), "APAGOU - " & NomeLOG, NomeLOG)
                Next

                ' Numbering continues from the last number left after the deletions. New automatic
                ' guides are created for every fonte in LFF, dated today.
                Dim _nxtGuia As Integer = UtilFFService.DaUltimoNumeroGuia(1, Ano, Mes, FF_CGA) + 1
                UtilFFService.CriaGuiasDescontoVencimentosAutomaticas(1, Ano, Mes, LFF, Now.Date, _nxtGuia, NomeLOG)

            End If

            Dim RedService As New RequisicaoFundosService

            ' Each fund requisition for the same month codes is deleted and then rebuilt from
            ' current data, so it reflects the recalculated salaries.
            SQL = "SELECT * FROM RequisicaoFundos WHERE (Ano = @Ano) AND (Mes IN (" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & "))"
            DTBFF = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("Ano", Ano))

            For Each r As DataRow In DTBFF.Rows
                'Obter dados guia sem personalização Projeto
                'apagar e guardar com dados originais des de 10 de janeiro de 2020

                'apagar
                'Obter dados originais da base de dados
                'gravar

                Dim PK_Rubrica = r.Try("PK_RequisicaoFundos", 0)
                'apagar
                RedService.ApagaRequisicaoFundos(PK_Rubrica, NomeLOG)
                ' Data is read after the delete, keyed by the stored row's own month, fonte and
                ' requisition number, and saved again under that number.
                Dim RF As DTORequisicaoFundos = RedService.DaDadosRequisicaoFundos(1, Ano, r.Try("Mes", 0), r.Try("FonteFinanciamento", 0), True, NomeLOG,
                                                                                   r.Try("NumeroRequisicao", 0))
                'gravar
                RedService.GravaRequisicaoFundos(1, Ano, r.Try("Mes", 0), RF.Fonte_Financiamento, RF.Numero_Requisicao, RF.Observacoes_Requisicao,
                                                 RF.ReqFundos_Rubricas, NomeLOG)


            Next

            ' Spending plans for the same month codes go through the same delete, rebuild and
            ' save, keyed by their stored month and fonte.
            SQL = "SELECT * FROM PlanoAplicacaoVerbas WHERE (Ano = @Ano) AND (Mes IN (" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & "))"
            DTBFF = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("Ano", Ano))

            For Each r As DataRow In DTBFF.Rows

                'apagar
                'Obter dados originais da base de dados
                'gravar

                Dim PK_Rubrica = r.Try("PK_PlanoAplicacaoVerbas", 0)
                'apagar
                RedService.ApagaPlanoAplicacaoVerbas(PK_Rubrica, NomeLOG)
                Dim PAV As DTOPlanoAplicacaoVerbas = RedService.DaDadosPlanoAplicacaoVerbas(1, Ano, r.Try("Mes", 0), r.Try("FonteFinanciamento", 0))
                'gravar
                RedService.GravaPlanoAplicacaoVebas(1, Ano, r.Try("Mes", 0), PAV.Fonte_Financiamento, PAV.AplicacaoVerbas_Rubricas, NomeLOG)

            Next

            'APAGAR FICHEIRO CGA
            Dim UtilCGAService As New UtilVencimentosCGAService
            ' The month's CGA file is fetched to get its key, deleted, then fetched again.
            Dim Fich As DTOFicheiroCGA = UtilCGAService.DaFicheiroCGA(1, Ano, Mes, False, NomeLOG, False)
            UtilCGAService.ApagaFicheiroCGA(Fich.PK_FicheiroCGA, NomeLOG)
            Fich = UtilCGAService.DaFicheiroCGA(1, Ano, Mes, False, NomeLOG, False)


            'APAGAR FICHEIRO BANCO
            Dim BCService As New BancosService
            ' The month's bank file goes through the same fetch, delete and fetch, using the full
            ' list of banks.
            Dim LBancos = BCService.DaListaBancos()
            Dim FBanco As DTOFicheiroBanco = BCService.DaFicheiroBanco(1, Ano, Mes, False, LBancos, NomeLOG)
            BCService.ApagaFicheiroBanco(FBanco.PK_FicheiroBanco, NomeLOG)
            FBanco = BCService.DaFicheiroBanco(1, Ano, Mes, False, LBancos, NomeLOG)

        End If

    End Sub

End Class
End Namespace
