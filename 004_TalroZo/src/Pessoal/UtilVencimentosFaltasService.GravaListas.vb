' Saves, for one vencimento, the lists of faltas to discount under several categories, and
' computes the base value after doença discounts. Each Grava method syncs in two steps. First it
' saves every entry flagged Descontar_Falta as a row tied to PKVencimento and collects the keys
' read back after Save. Then it queries that vencimento's rows in the same table and deletes every
' key it did not collect. CalculaValorProcessarVencBaseComFaltasDoenca calls
' CalculaValorLinhaDescontoDoenca only when the DTOVencDoenca total is 0.0. When SoCalcularValor
' is False, it writes its result into the caller's rubrica DTO and into the first matching abono.
Imports System.Collections.Generic
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports System.Linq
Imports InovarDal.DALPESSOAL

Namespace Pessoal
Partial Public Class UtilVencimentosFaltasService

#Region "GRAVAR LISTA DE FALTAS A DESCONTAR - Acidentes de Trabalho"
    Public Sub GravaListaFaltasVencimentoAcidentesTrabalho(ByVal L As List(Of DTOVencimentoFaltasDescontar), ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)

        ' Keys of the rows saved in this call. Every existing row of this vencimento whose key is
        ' not in this list is deleted afterwards, so entries left unflagged drop out of the table.
        Dim ListaManter_NA As New List(Of Integer)

        For Each FD In L
            If FD.Descontar_Falta Then
                ' Constructed with the DTO's PK_VencimentoFaltaDescontar. The key added to the
                ' keep list is read back from the object after Save, so it is whatever key Save
                ' leaves on it.
                Dim U As New VencimentosAcidentesFalta(FD.PK_VencimentoFaltaDescontar)
                U.Fk_Vencimento = PKVencimento
                U.Fk_FaltaFuncionario = FD.FK_FaltaFuncionario
                U.TemposHoras = FD.Numero_Tempos
                U.Save(LogUtilizadorIP)
                ListaManter_NA.Add(U.Pk_VencimentoAcidenteFalta)
            End If
        Next

        ' --- AINDA DESTE VENCIMENTO ---
        Dim ds As DataSet = DB.Select(VencimentosAcidentesFalta.Columns.Pk_VencimentoAcidenteFalta).From(VencimentosAcidentesFalta.Schema) _
            .Where(VencimentosAcidentesFalta.Columns.Pk_VencimentoAcidenteFalta).NotIn(ListaManter_NA) _
            .And(VencimentosAcidentesFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).ExecuteDataSet()
        ' Runs only after all saves, so the keep list already holds every kept key. The query is
        ' limited to Fk_Vencimento = PKVencimento, so rows of other vencimentos are never touched.
        ' Here the key is read through DataRows.Try with 0 as the fallback, while the other Grava
        ' methods use CInt.
        For Each LRemover_DR As DataRow In ds.Tables(0).Rows
            VencimentosAcidentesFalta.Delete(MilaLia.Core.Extensions.Data.DataRows.Try(LRemover_DR, "Pk_VencimentoAcidenteFalta", 0))
        Next

    End Sub
#End Region

#Region "VENCIMENTOS - FALTAS A DESCONTAR POR DOENÇA (comum ou por acidente de trabalho - especie 501)"

    ''' <summary>
    ''' Months cost VencBase each and days cost VencBase/30 each; these two are rounded to cents
    ''' together. Tempos are priced at VencBase*12/(52*NHoras) and rounded separately, then the two
    ''' amounts are added. Example: VencBase 900, Meses 1, Dias 3, Tempos 2, NHoras 35 gives 990.00,
    ''' plus 2*10800/1820 = 11.868… rounded to 11.87, for a total of 1001.87. An NHoras of 0 would
    ''' divide by zero; the caller passes at least 1 when HorarioSemanal is 0.
    ''' </summary>
    Public Function CalculaValorLinhaDescontoDoenca(ByVal VencBase As Double, ByVal Meses As Integer, ByVal Dias As Integer, ByVal Tempos As Integer, ByVal NHoras As Integer) As Double
        '' INO-4384
        '' Por solicitação do cliente, os vencimentos baseados em 30 dias mensais não podem ter essa diferença de 1 cent nos dias para desconto.
        Return (GLOBAL_.UtilService.Arredonda(VencBase * Meses + (VencBase / 30) * Dias, 2) + GLOBAL_.UtilService.Arredonda(Tempos * (VencBase * 12 / (52 * NHoras)), 2))
    End Function

#End Region

#Region "CALCULO VENCIMENTO BASE"

    ''' <summary>
    ''' Por omissão o parâmetro SoCalcularValor deve ser TRUE, caso seja para atualizar o vencimento, então em Producão passar para FALSE para gravar os valores.
    ''' </summary>
    Public Function CalculaValorProcessarVencBaseComFaltasDoenca(ByVal Ano As Integer, ByVal Mes As Integer, ByVal DescontaSS As Boolean, ByVal VencimentoHorario As Double, ByVal HorarioSemanal As Integer, ByVal TotalVenc As Double, ByVal TotalFaltas As Double, ByVal TosybeNiaactivos As Double, ByVal DTD As DTOVencDoenca, ByVal DTRP As DTOVencRubricaPrincipal, ByVal LAbonos As List(Of DTOVencimentoAbono), ByVal SoCalcularValor As Boolean) As Double

        ' With DescontaSS the result is only TotalVenc minus TotalFaltas, rounded. There is no
        ' doença deduction, no clamp at zero and no write to DTRP or LAbonos, whatever
        ' SoCalcularValor holds.
        Dim DescontoBase As Double = 0.0
        If DescontaSS Then
            DescontoBase = UtilService.Arredonda(TotalVenc - TotalFaltas, 2)
        Else

            ' Doença
            Dim ValorDoenca As Double = 0 ' só para efeitos de apresentação no ecrã, apenas acontece para meses anteriores a 2016 (tb para 13 e 14 mes de Junho de 2016)

            ' When DTD is Nothing, ValorDoenca stays 0 and only the faltas are deducted.
            If DTD IsNot Nothing Then

                ' Valor de doença
                Dim TotalMeses As Integer = 0
                Dim TotalDias As Integer = 0
                Dim TotalTempos As Integer = 0
                Dim F_Horario As Integer = 1 ' horario semanal
                TotalMeses = DTD.Meses_Doenca
                TotalDias = DTD.Dias_Doenca
                TotalTempos = DTD.Tempos_Doenca
                ' Keeps the divisor used in CalculaValorLinhaDescontoDoenca non-zero, because a
                ' HorarioSemanal of 0 is replaced by 1.
                If HorarioSemanal <> 0 Then F_Horario = HorarioSemanal

                ' A stored Total_Doenca other than 0.0 takes precedence over recomputing the value
                ' from months, days and tempos.
                If DTD.Total_Doenca = 0.0 Then

                    ValorDoenca = CalculaValorLinhaDescontoDoenca(VencimentoHorario, TotalMeses, TotalDias, TotalTempos, F_Horario)

                Else
                    ValorDoenca = DTD.Total_Doenca
                End If

                '' somar todos os descontos ao vencimento base a excepção do desconto normal que nao entra para o calculo
                Select Case Ano
                    ' In 2013, months 1, 21, 31 and 41 keep the value chosen above. Every other
                    ' 2013 month replaces it with the sum of the three ValorDias parts.
                    Case 2013
                        Select Case Mes
                            Case 1
                                '' em janeiro era acumulado
                            Case 21 '' subsidio natal
                            Case 31 '' subsidio ferias
                            Case 41
                                '' só usar natal e ferias
                            Case Else
                                ValorDoenca = UtilService.Arredonda(DTD.ValorDias_ZeroPerc + DTD.ValorDias_90Perc + DTD.ValorDias_100Perc, 2)
                        End Select
                    ' For every year after 2013 the ValorDias sum overwrites the value chosen
                    ' above. Years before 2013 match no case and keep that value.
                    Case Is > 2013
                        ''> entao já é igual entao é adicionado
                        ValorDoenca = UtilService.Arredonda(DTD.ValorDias_ZeroPerc + DTD.ValorDias_90Perc + DTD.ValorDias_100Perc, 2)
                End Select

            End If

            ' Example: TotalVenc 1000, TotalFaltas 50 and ValorDoenca 980 give -30, which the
            ' clamp below turns into 0.
            DescontoBase = UtilService.Arredonda(TotalVenc - TotalFaltas - ValorDoenca, 2)

            If DescontoBase < 0 Then
                DescontoBase = 0.0
            End If

            ' avanca tambem para o abono
            If SoCalcularValor = False Then
                ' Only in this mode are the caller's objects changed. DTRP must not be Nothing
                ' here, while LAbonos may be Nothing.
                DTRP.Valor_Processar = DescontoBase

                '' Valor do abono de vencimento base
                If LAbonos IsNot Nothing Then
                    For Each ABONO In LAbonos
                        ' Only the first non-retroactive abono with Tipo_Abono 1 and a non-zero
                        ' value is updated, to the clamped base plus TosybeNiaactivos. Exit For
                        ' leaves any later matches unchanged, and an abono whose value is 0 is
                        ' never picked.
                        If ABONO.Tipo_Abono = 1 And ABONO.Abono_Retroactivo = False And ABONO.Valor_Abono <> 0 Then
                            ABONO.Valor_Abono = UtilService.Arredonda(DescontoBase + TosybeNiaactivos, 2)
                            Exit For
                        End If
                    Next
                End If
            End If

        End If

        Return DescontoBase

    End Function

#End Region

#Region "GRAVAR LISTA DE FALTAS A DESCONTAR - Vencimento Base - Faltas Justificadas - Especie 502"

    ''' <summary>
    ''' Same save-then-prune sync as the acidentes method, applied to the justificadas table.
    ''' </summary>
    Public Sub GravaListaFaltasVencBase_Justificadas(ByVal L As List(Of DTOVencimentoFaltasDescontar), ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)

        Dim ListaManter_NA As New List(Of Integer)
        For Each FD In L
            If FD.Descontar_Falta Then
                Dim U As New VencimentosBaseFaltasJustificada(FD.PK_VencimentoFaltaDescontar)
                U.Fk_Vencimento = PKVencimento
                U.Fk_FaltaFuncionario = FD.FK_FaltaFuncionario
                U.TemposHoras = FD.Numero_Tempos
                U.Save(LogUtilizadorIP)
                ListaManter_NA.Add(U.Pk_VencimentoBaseFaltaJustificada)
            End If
        Next

        ' --- AINDA DESTE VENCIMENTO ---
        Dim ds As DataSet = DB.Select(VencimentosBaseFaltasJustificada.Columns.Pk_VencimentoBaseFaltaJustificada) _
            .From(VencimentosBaseFaltasJustificada.Schema) _
            .Where(VencimentosBaseFaltasJustificada.Columns.Pk_VencimentoBaseFaltaJustificada).NotIn(ListaManter_NA) _
            .And(VencimentosBaseFaltasJustificada.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).ExecuteDataSet()
        For Each LRemover_DR As DataRow In ds.Tables(0).Rows
            ' The key is converted with CInt, so a DBNull key raises an InvalidCastException
            ' instead of falling back to 0.
            VencimentosBaseFaltasJustificada.Delete(CInt(LRemover_DR("Pk_VencimentoBaseFaltaJustificada")))
        Next

    End Sub

#End Region

#Region "GRAVAR LISTA DE FALTAS A DESCONTAR - Vencimento Base - Faltas Por Greve - Especie 055"

    ''' <summary>
    ''' Same save-then-prune sync, applied to the greve table.
    ''' </summary>
    Public Sub GravaListaFaltasVencBase_Greve(ByVal L As List(Of DTOVencimentoFaltasDescontar), ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)

        Dim ListaManter_NA As New List(Of Integer)

        For Each FD In L
            If FD.Descontar_Falta Then
                Dim U As New VencimentosBaseFaltasGreve(FD.PK_VencimentoFaltaDescontar)
                U.Fk_Vencimento = PKVencimento
                U.Fk_FaltaFuncionario = FD.FK_FaltaFuncionario
                U.TemposHoras = FD.Numero_Tempos
                U.Save(LogUtilizadorIP)
                ListaManter_NA.Add(U.Pk_VencimentoBaseFaltaGreve)
            End If
        Next

        ' --- AINDA DESTE VENCIMENTO ---
        Dim ds As DataSet = DB.Select(VencimentosBaseFaltasGreve.Columns.Pk_VencimentoBaseFaltaGreve, VencimentosBaseFaltasGreve.Columns.Fk_FaltaFuncionario) _
            .From(VencimentosBaseFaltasGreve.Schema) _
            .Where(VencimentosBaseFaltasGreve.Columns.Pk_VencimentoBaseFaltaGreve).NotIn(ListaManter_NA) _
            .And(VencimentosBaseFaltasGreve.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).ExecuteDataSet()
        For Each LRemover_DR As DataRow In ds.Tables(0).Rows
            VencimentosBaseFaltasGreve.Delete(CInt(LRemover_DR("Pk_VencimentoBaseFaltaGreve")))
        Next

    End Sub

#End Region

#Region "GRAVAR LISTA DE FALTAS A DESCONTAR - Licenças Parentalidade"

    Public Sub GravaListaFaltasVencimentoParentalidade(ByVal L As List(Of DTOVencimentoFaltasDescontar), ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)

        Dim ListaManter_NA As New List(Of Integer)
        For Each FD In L
            If FD.Descontar_Falta Then
                Dim U As New VencimentosParentalidadeFalta(FD.PK_VencimentoFaltaDescontar)
                U.Fk_Vencimento = PKVencimento
                U.Fk_FaltaFuncionario = FD.FK_FaltaFuncionario
                ' Here Numero_Tempos carries the TipoTaxa value instead of hours. CInt rounds a
                ' fractional value to the nearest integer, and halves go to the even one.
                U.TipoTaxa = CInt(FD.Numero_Tempos)
                U.Save(LogUtilizadorIP)
                ListaManter_NA.Add(U.Pk_VencimentoParentalidadeFalta)
            End If
        Next

        ' --- AINDA DESTE VENCIMENTO ---
        Dim ds As DataSet = DB.Select(VencimentosParentalidadeFalta.Columns.Pk_VencimentoParentalidadeFalta) _
            .From(VencimentosParentalidadeFalta.Schema) _
            .Where(VencimentosParentalidadeFalta.Columns.Pk_VencimentoParentalidadeFalta).NotIn(ListaManter_NA) _
            .And(VencimentosParentalidadeFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).ExecuteDataSet()
        For Each LRemover_DR As DataRow In ds.Tables(0).Rows
            VencimentosParentalidadeFalta.Delete(CInt(LRemover_DR("Pk_VencimentoParentalidadeFalta")))
        Next

    End Sub

#End Region

#Region "GRAVAR LISTA DE FALTAS A DESCONTAR - Subsidio Refeição - Especie 402"

    ''' <summary>
    ''' LFaltas_NA is separate from L: its keys refer to FaltasFuncionario rows, not to the subsidio
    ''' link rows synced below.
    ''' </summary>
    Public Sub GravaListaFaltasVencimentoSubRefeicao(ByVal L As List(Of DTOVencimentoFaltasDescontar), ByVal LFaltas_NA As List(Of Integer), ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)

        Dim ListaManter_NA As New List(Of Integer)
        For Each FD In L
            If FD.Descontar_Falta Then
                Dim U As New VencimentosSubsidioRefeicaoFalta(FD.PK_VencimentoFaltaDescontar)
                U.Fk_Vencimento = PKVencimento
                U.Fk_FaltaFuncionario = FD.FK_FaltaFuncionario
                ' No TemposHoras is stored for this table, only the vencimento and falta links.
                U.Save(LogUtilizadorIP)
                ListaManter_NA.Add(U.Pk_VencimentoSubsidioRefeicaoFalta)
            End If
        Next

        ' --- AINDA DESTE VENCIMENTO ---
        Dim ds As DataSet = DB.Select(VencimentosSubsidioRefeicaoFalta.Columns.Pk_VencimentoSubsidioRefeicaoFalta) _
            .From(VencimentosSubsidioRefeicaoFalta.Schema) _
            .Where(VencimentosSubsidioRefeicaoFalta.Columns.Pk_VencimentoSubsidioRefeicaoFalta).NotIn(ListaManter_NA) _
            .And(VencimentosSubsidioRefeicaoFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).ExecuteDataSet()
        For Each LRemover_DR As DataRow In ds.Tables(0).Rows
            VencimentosSubsidioRefeicaoFalta.Delete(CInt(LRemover_DR("Pk_VencimentoSubsidioRefeicaoFalta")))
        Next

        ' --- VERIFICAR SE EXISTEM FALTAS "*NÃO ANALISADO*", QUE FORAM IGNORADAS, AO CONTRÁRIO, SERÁ REATIVADA ELA NO PRÓXIMO PROCESSAMENTO ---
        If LFaltas_NA IsNot Nothing AndAlso LFaltas_NA.Count > 0 Then
            For Each PKFalt As Integer In LFaltas_NA
                Dim UFaltaNaoAnaliada As New FaltasFuncionario(PKFalt)
                ' A key whose object reports IsNew is skipped, so nothing is saved for it.
                If UFaltaNaoAnaliada.IsNew Then
                    ' Nada a fazer, a situação pode ter acontecido, logo após o processamento do vencimento, existir uma falta inserida no historico de vencimentos
                Else
                    UFaltaNaoAnaliada.Fk_Vencimento = -1
                    UFaltaNaoAnaliada.Save(LogUtilizadorIP)
                End If
            Next

        End If

    End Sub

#End Region

End Class
End Namespace
