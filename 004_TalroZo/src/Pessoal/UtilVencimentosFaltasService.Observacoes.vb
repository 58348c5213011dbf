Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs

Namespace Pessoal
Partial Public Class UtilVencimentosFaltasService
    ''' <summary>
    ''' Builds the payslip remark from the deducted absences, meal allowance, sickness, parental
    ''' leave and IRS reduction. Segments are joined with "; " and the result replaces
    ''' Observacoes_Vencimento.
    ''' </summary>
    Public Sub ColocaFaltasNasObservacoes(V As TalroZo.DALDTOs.DTOVencimento, EscolaMultiMoeda As Boolean, Docente As Boolean)
        Dim Deduz_Prest As String = ""
        Dim UtilVencFaltasService As New UtilVencimentosFaltasService
        Dim UtilService As New GLOBAL_.UtilService
        ' Teaching staff are counted in "tempo(s)" and other staff in "hora(s)".
        Dim NomeTempos As String = "tempo(s)"
        If Docente = False Then
            NomeTempos = "hora(s)"
        End If

        For Each Item As DTOVencBaseTipoFalta In V.Vencimento_RubricaPrincipal.Tabela_TipoFaltas

            Dim ContaDiasFaltas As Integer = 0
            Dim ContaTemposFaltas As Double = 0
            Dim ListaMesesFaltasDescontar As String = ""
            Dim ListaMesesFaltasDescontarController As New List(Of String)
            ' For type 2 with parental-leave days, the day count is rebuilt from the discounted
            ' justified absences of the first table entry, leaving out absences whose Id_Falta is
            ' in the parental-leave list. Only this branch builds a month list.
            If Item.Tipo_Falta = 2 AndAlso V.Vencimento_Parentalidade IsNot Nothing AndAlso V.Vencimento_Parentalidade.Total_Dias > 0 Then
                Dim lstIDsFaltasEntramDesconto As List(Of Integer) = UtilVencFaltasService.DaListaFaltasEntramDescontoDaParentalidade()


                'dias
                For Each Ponto As DTOVencimentoFaltasDescontar In V.Vencimento_RubricaPrincipal.Tabela_TipoFaltas.Item(0).ListaFaltas_Justificadas
                    If Ponto.Descontar_Falta = True Then

                        Dim Mes As String = UtilService.DaNomeMes(GLOBAL_.UtilService.CDateMinha(Ponto.Data_Falta).Month, False)
                        ' Each month is listed once, in the order it first appears.
                        If Not ListaMesesFaltasDescontarController.Contains(Mes) Then
                            If Trim(ListaMesesFaltasDescontar) = "" Then
                                ListaMesesFaltasDescontar = "(de " & Mes & ""
                            Else
                                ListaMesesFaltasDescontar = ListaMesesFaltasDescontar & ", " & Mes
                            End If
                            ListaMesesFaltasDescontarController.Add(Mes)
                        End If

                        ' One record is loaded per discounted absence to read its Id_Falta.
                        Dim _FaltaFuncionario As New FaltasFuncionario(Ponto.FK_FaltaFuncionario)

                        If lstIDsFaltasEntramDesconto.Contains(_FaltaFuncionario.Id_Falta) = False Then
                            ContaDiasFaltas = ContaDiasFaltas + 1
                        End If

                    End If
                Next
            Else

                ' Without the parental-leave recount, the precomputed day count is used and the
                ' segment has no month list.
                ContaDiasFaltas = Item.Numero_Dias

            End If
            ' Tempos always come from the type's own count, whichever branch set the days.
            ContaTemposFaltas = Item.Numero_Tempos

            ' The closing parenthesis is added only if at least one month was listed.
            If Trim(ListaMesesFaltasDescontar) <> "" Then ListaMesesFaltasDescontar = ListaMesesFaltasDescontar & ")"

            ' A segment is written only when days or tempos are above zero. For example: "Desconta
            ' 2 dia(s) e 3 tempo(s) (de Janeiro) de X".
            If ContaDiasFaltas > 0 Then
                If ContaTemposFaltas > 0 Then
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaDiasFaltas & " dia(s) e " & ContaTemposFaltas & " " & NomeTempos & " " & ListaMesesFaltasDescontar & " de " & Item.Nome_TipoFalta
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta " & ContaDiasFaltas & " dia(s) e " & ContaTemposFaltas & " " & NomeTempos & " " & ListaMesesFaltasDescontar & " de " & Item.Nome_TipoFalta
                    End If
                Else
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaDiasFaltas & " dia(s) " & ListaMesesFaltasDescontar & " de " & Item.Nome_TipoFalta
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta " & ContaDiasFaltas & " dia(s) " & ListaMesesFaltasDescontar & " de " & Item.Nome_TipoFalta
                    End If
                End If
            Else
                If ContaTemposFaltas > 0 Then
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaTemposFaltas & " " & NomeTempos & " " & ListaMesesFaltasDescontar & " de " & Item.Nome_TipoFalta
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta " & ContaTemposFaltas & " " & NomeTempos & " " & ListaMesesFaltasDescontar & " de " & Item.Nome_TipoFalta
                    End If
                End If
            End If

        Next


        ' Meal-allowance months are taken from the distinct months of its absences. The segment
        ' appears only when Dias_Faltas is above zero.
        If V.Vencimento_SubRefeicao.Dias_Faltas > 0 Then
            Dim ListaMesesFaltasSubRefeicao As List(Of String) = (From g In V.Vencimento_SubRefeicao.Lista_Faltas Select UtilService.DaNomeMes(GLOBAL_.UtilService.CDateMinha(g.Data_Falta).Month)).Distinct.ToList

            Dim ListaMesesFaltasDescontar As String = ""
            For MES As Integer = 0 To ListaMesesFaltasSubRefeicao.Count - 1

                If Trim(ListaMesesFaltasDescontar) = "" Then ListaMesesFaltasDescontar = "(de " & ListaMesesFaltasSubRefeicao(MES) & "" Else ListaMesesFaltasDescontar = ListaMesesFaltasDescontar & ", " & ListaMesesFaltasSubRefeicao(MES)
            Next
            If Trim(ListaMesesFaltasDescontar) <> "" Then ListaMesesFaltasDescontar = ListaMesesFaltasDescontar & ")"

            If Trim(Deduz_Prest) = "" Then
                Deduz_Prest = "Desconta " & V.Vencimento_SubRefeicao.Dias_Faltas & " dia(s) " & ListaMesesFaltasDescontar & " de Subsídio de Refeição"
            Else
                Deduz_Prest = Deduz_Prest & "; Desconta " & V.Vencimento_SubRefeicao.Dias_Faltas & " dia(s) " & ListaMesesFaltasDescontar & " de Subsídio de Refeição"
            End If
        End If

        'Doença
        Dim ContaMesesDoenca As Integer = V.Vencimento_Doenca.Meses_Doenca
        ' Sick days are the sum of the plain, 0%, 90% and 100% counters.
        Dim ContaDiasDoenca As Integer = V.Vencimento_Doenca.Dias_Doenca + V.Vencimento_Doenca.Dias_ZeroPerc + V.Vencimento_Doenca.Dias_90Perc + V.Vencimento_Doenca.Dias_100Perc
        Dim ContaTemposDoenca As Integer = V.Vencimento_Doenca.Tempos_Doenca

        Dim ListaMesesFaltasDoenca As List(Of String) = (From g In V.Vencimento_Doenca.ListaFaltas_Doenca Select g.Nome_Mes_Falta).Distinct.ToList

        Dim ListaMesesFaltasDescontarDoenca As String = ""
        For MES As Integer = 0 To ListaMesesFaltasDoenca.Count - 1

            If Trim(ListaMesesFaltasDescontarDoenca) = "" Then ListaMesesFaltasDescontarDoenca = "(de " & ListaMesesFaltasDoenca(MES) & "" Else ListaMesesFaltasDescontarDoenca = ListaMesesFaltasDescontarDoenca & ", " & ListaMesesFaltasDoenca(MES)
        Next
        If Trim(ListaMesesFaltasDescontarDoenca) <> "" Then ListaMesesFaltasDescontarDoenca = ListaMesesFaltasDescontarDoenca & ")"

        ' Only the non-zero parts among months, days and tempos appear in the sickness segment.
        ' Nothing is added when all three are zero.
        If ContaMesesDoenca > 0 Then
            If ContaDiasDoenca > 0 Then
                If ContaTemposDoenca > 0 Then
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaMesesDoenca & " mês " & ContaDiasDoenca & " dia(s) e " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta  " & ContaMesesDoenca & " mês " & ContaDiasDoenca & " dia(s) e " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    End If
                Else
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta  " & ContaMesesDoenca & " mês e " & ContaDiasDoenca & " dia(s) " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta " & ContaMesesDoenca & " mês e " & ContaDiasDoenca & " dia(s) " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    End If
                End If
            Else
                If ContaTemposDoenca > 0 Then
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaMesesDoenca & " mês e " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta  " & ContaMesesDoenca & " mês e " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    End If
                Else
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaMesesDoenca & " mês " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta  " & ContaMesesDoenca & " mês " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    End If
                End If
            End If
        Else
            If ContaDiasDoenca > 0 Then
                If ContaTemposDoenca > 0 Then
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaDiasDoenca & " dia(s) e " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta " & ContaDiasDoenca & " dia(s) e " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    End If
                Else
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaDiasDoenca & " dia(s) " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta " & ContaDiasDoenca & " dia(s) " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    End If
                End If
            Else
                If ContaTemposDoenca > 0 Then
                    If Trim(Deduz_Prest) = "" Then
                        Deduz_Prest = "Desconta " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    Else
                        Deduz_Prest = Deduz_Prest & "; Desconta " & ContaTemposDoenca & " " & NomeTempos & " " & ListaMesesFaltasDescontarDoenca & " por Doença"
                    End If
                End If
            End If

        End If


        ' Parental leave is optional and is reported only when Total_Dias is above zero.
        If Not V.Vencimento_Parentalidade Is Nothing Then
            Dim ContaDiasParentalidade As Integer = V.Vencimento_Parentalidade.Total_Dias
            If ContaDiasParentalidade > 0 Then
                Dim ListaMesesFaltas            As List(Of String) = (From g In V.Vencimento_Parentalidade.Lista_Faltas Select g.Nome_Mes_Falta).Distinct.ToList
                Dim ListaMesesFaltasDescontar   As String = ""
                For MES As Integer = 0 To ListaMesesFaltas.Count - 1
                    If Trim(ListaMesesFaltasDescontar) = "" Then ListaMesesFaltasDescontar = "(de " & ListaMesesFaltas(MES) & "" Else ListaMesesFaltasDescontar = ListaMesesFaltasDescontar & ", " & ListaMesesFaltas(MES)
                Next
                If Trim(ListaMesesFaltasDescontar) <> "" Then ListaMesesFaltasDescontar = ListaMesesFaltasDescontar & ")"

                If Trim(Deduz_Prest) = "" Then
                    ' Multi-currency schools label this segment "Doença/Parentalidade".
                    Deduz_Prest = "Desconta " & ContaDiasParentalidade & " dia(s) " & ListaMesesFaltasDescontar & " por " & If(EscolaMultiMoeda, "Doença/Parentalidade", "Parentalidade") & ""
                Else
                    Deduz_Prest = Deduz_Prest & "; Desconta " & ContaDiasParentalidade & " dia(s) " & ListaMesesFaltasDescontar & " por " & If(EscolaMultiMoeda, "Doença/Parentalidade", "Parentalidade")
                End If
            End If
        End If

        If Trim(V.Vencimentos_DadosFunc._TipoReducaoTaxaIRS) <> "" Then
            Dim TextoBase As String = ""
            ' Reduction codes are separated by ";". Unknown codes add no text.
            Dim Tipos() As String = Split(V.Vencimentos_DadosFunc._TipoReducaoTaxaIRS, ";", -1)
            Dim nFESTIPO As String
            If Tipos.Length = 1 Then
                nFESTIPO = ""
                Select Case Tipos(0)
                    Case "ART12"
                        nFESTIPO = "ao abrigo do Programa Regressar"
                    Case "CRED_HABIT"
                        ' The rent reduction is only mentioned for salaries before 2025.
                        If V.Ano_Vencimento < 2025 Then
                            nFESTIPO = "por arrendamento"
                        End If
                    Case "IRS_JOVEM"
                        nFESTIPO = "ao abrigo do Programa IRS Jovem"
                End Select
                ' With a single code, only IRS_JOVEM shows a percentage, taken from a fraction
                ' times 100. For example, 0.5 gives "de 50%".
                If nFESTIPO <> "" Then TextoBase = "Aplicada redução de IRS (" & nFESTIPO & ")" & If(Tipos(0) = "IRS_JOVEM", " de " & V.Vencimentos_DadosFunc._TipoReducaoTaxaIRSValor * 100 & "%", "")

            Else
                ' With several codes, the first keeps its long wording and later ones are added in
                ' short form, such as "ao abrigo do Programa Regressar, IRS Jovem". No percentage
                ' is shown.
                nFESTIPO = ""
                For Each Tipo In Tipos
                    Select Case Tipo
                        Case "ART12"
                            nFESTIPO = If(Trim(nFESTIPO) = "", "ao abrigo do Programa Regressar", nFESTIPO & ", Programa Regressar")
                        Case "CRED_HABIT"
                            If V.Ano_Vencimento < 2025 Then
                                nFESTIPO = If(Trim(nFESTIPO) = "", "por arrendamento", nFESTIPO & ", Arrendamento")
                            End If
                        Case "IRS_JOVEM"
                            nFESTIPO = If(Trim(nFESTIPO) = "", "ao abrigo do Programa IRS Jovem", nFESTIPO & ", IRS Jovem")
                    End Select
                Next
                If nFESTIPO <> "" Then TextoBase = "Aplicada redução de IRS (" & nFESTIPO & ")"
            End If

            If Trim(Deduz_Prest) = "" Then
                Deduz_Prest = TextoBase
            ElseIf TextoBase <> "" Then
                Deduz_Prest = Deduz_Prest & "; " & TextoBase
            End If
        End If


        V.Vencimentos_DadosFunc.Observacoes_Vencimento = Deduz_Prest

    End Sub

    ''' <summary>
    ''' Links every absence marked for discount to the salary record PKVencimento and unlinks the
    ''' absences no longer used. Sub-allowance, sickness and accident data must be present; parental
    ''' leave may be Nothing.
    ''' </summary>
    Public Sub ActualizaRegistoFaltaVencimento(V As TalroZo.DALDTOs.DTOVencimento, PKVencimento As Integer, LogUtilizadorIP As String)
        Dim lstIDsQueEntraramNoCalculo As New List(Of Integer)
        ' With no main rubric nothing is linked or unlinked, so existing links stay as they are.
        If V.Vencimento_RubricaPrincipal Is Nothing Then Exit Sub

        If V.Vencimento_RubricaPrincipal.Tabela_TipoFaltas.Count <> 0 Then
            ' Positions 0, 1 and 2 are read as justified, strike and unjustified absences, so a
            ' non-empty table needs at least three entries.
            For Each Ponto As DTOVencimentoFaltasDescontar In V.Vencimento_RubricaPrincipal.Tabela_TipoFaltas.Item(0).ListaFaltas_Justificadas 'Faltas Justificadas
                If Ponto.Descontar_Falta = True Then
                    ' The Contains checks keep each absence id once, even when it appears in
                    ' several lists.
                    If Not lstIDsQueEntraramNoCalculo.Contains(Ponto.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(Ponto.FK_FaltaFuncionario)
                End If
            Next
            For Each Ponto As DTOVencimentoFaltasDescontar In V.Vencimento_RubricaPrincipal.Tabela_TipoFaltas.Item(1).ListaFaltas_Greve 'Faltas Greve
                If Ponto.Descontar_Falta = True Then
                    If Not lstIDsQueEntraramNoCalculo.Contains(Ponto.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(Ponto.FK_FaltaFuncionario)
                End If
            Next
            For Each Ponto As DTOVencimentoFaltasDescontar In V.Vencimento_RubricaPrincipal.Tabela_TipoFaltas.Item(2).ListaFaltas_Injustificadas 'Faltas Injustificadas
                If Ponto.Descontar_Falta = True Then
                    If Not lstIDsQueEntraramNoCalculo.Contains(Ponto.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(Ponto.FK_FaltaFuncionario)
                End If
            Next
        End If
        For Each Item As DTOVencBaseTipoFalta In V.Vencimento_RubricaPrincipal.Tabela_TipoFaltas
            ' The 31-day-month list may be Nothing.
            If Not Item._ListaFaltasDescontarMeses31 Is Nothing AndAlso Item._ListaFaltasDescontarMeses31.Count > 0 Then
                For Each FaltasDescontar31 In Item._ListaFaltasDescontarMeses31
                    If FaltasDescontar31.Descontar_Falta = True Then
                        If Not lstIDsQueEntraramNoCalculo.Contains(FaltasDescontar31.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(FaltasDescontar31.FK_FaltaFuncionario)
                    End If
                Next
            End If
        Next

        'Subsidio_Refeicao
        For Each Ponto As DTOVencimentoFaltasDescontar In V.Vencimento_SubRefeicao.Lista_Faltas
            If Ponto.Descontar_Falta = True Then
                If Not lstIDsQueEntraramNoCalculo.Contains(Ponto.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(Ponto.FK_FaltaFuncionario)
            End If
        Next

        'Doenca
        For Each Ponto As DTOVencimentoFaltasDescontar In V.Vencimento_Doenca.ListaFaltas_Doenca
            If Ponto.Descontar_Falta = True Then
                If Not lstIDsQueEntraramNoCalculo.Contains(Ponto.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(Ponto.FK_FaltaFuncionario)
            End If
        Next

        If Not V.Vencimento_Parentalidade Is Nothing Then
            For Each Ponto As DTOVencimentoFaltasDescontar In V.Vencimento_Parentalidade.Lista_Faltas
                If Ponto.Descontar_Falta = True Then
                    If Not lstIDsQueEntraramNoCalculo.Contains(Ponto.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(Ponto.FK_FaltaFuncionario)
                End If
            Next
        End If

        For Each Falta In V.Vencimento_Acidentes._ListaFaltas
            If Falta.Descontar_Falta = True Then
                If Not lstIDsQueEntraramNoCalculo.Contains(Falta.FK_FaltaFuncionario) Then lstIDsQueEntraramNoCalculo.Add(Falta.FK_FaltaFuncionario)
            End If
        Next
        Dim FF As FaltasFuncionario
        For Item As Integer = 0 To lstIDsQueEntraramNoCalculo.Count - 1
            FF = New FaltasFuncionario(lstIDsQueEntraramNoCalculo(Item))
            ' Ids with no stored record are skipped.
            If FF.IsNew = False Then
                FF.Fk_Vencimento = PKVencimento
                FF.Save(LogUtilizadorIP)
            End If
        Next


        ' After linking, any absence still pointing at this salary but not in the calculated list
        ' is unlinked by setting Fk_Vencimento to 0. This must run after the linking loop so that
        ' the query sees the final set.
        Dim lstIDsDEVES_ApagarDoVencimento As DataSet = DB.Select(FaltasFuncionario.Columns.Pk_FaltaFuncionario).From(FaltasFuncionario.Schema).Where(FaltasFuncionario.Columns.Pk_FaltaFuncionario).NotIn(lstIDsQueEntraramNoCalculo).And(FaltasFuncionario.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).ExecuteDataSet
        For Each row As DataRow In lstIDsDEVES_ApagarDoVencimento.Tables(0).Rows
            Dim _FaltaFunc As New FaltasFuncionario(CType(row("Pk_FaltaFuncionario"), Integer))
            _FaltaFunc.Fk_Vencimento = 0
            _FaltaFunc.Save(LogUtilizadorIP)
        Next
    End Sub
End Class
End Namespace
