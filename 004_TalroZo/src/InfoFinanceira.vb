Imports TalroZo.DALDTOs

''' <summary>
''' The financial part of the MISI staff file, written under AgrupamentoPessoal after Pessoal: one
''' Rubrica per budget line of D.Aplicacao_Verbas, and from the 2022 layout one Montante per other
''' requested amount (D._OutrosMontantesRequisitados). Rests on the DTOs' fields, in their order, and on
''' how InfoPessoalDocente.RubricasVencimento writes a classification and an amount (class, alinea and
''' sub-alinea run together; amounts with a dot; before 2020 class "010308" takes alinea "00").
''' D.Requisicao_Fundos holds no fields, so nothing is written for it.
''' </summary>
Public Module InfoFinanceira

    Function XMLPessoal_Financeira(D As DTOExpPessoalMISI) As List(Of XElement)
        Return XMLPessoal_Financeira_2022(D, D.Ano_Exportacao, False)
    End Function

    ''' <summary>
    ''' No file shows a difference between the oldest and the 2014 layout, so they are one.
    ''' </summary>
    Function XMLPessoal_Financeira_2014(D As DTOExpPessoalMISI) As List(Of XElement)
        Return XMLPessoal_Financeira_2022(D, D.Ano_Exportacao, False)
    End Function

    Function XMLPessoal_Financeira_2022(D As DTOExpPessoalMISI, Ano As Integer) As List(Of XElement)
        Return XMLPessoal_Financeira_2022(D, Ano, True)
    End Function

    Private Function XMLPessoal_Financeira_2022(D As DTOExpPessoalMISI, Ano As Integer, ComOutrosMontantes As Boolean) As List(Of XElement)
        Dim Rubricas As New List(Of XElement)
        For Each rB As DTOExpPessoalMISIBalancete In If(D.Aplicacao_Verbas, New List(Of DTOExpPessoalMISIBalancete))
            Rubricas.Add(<Rubrica Classificacao=<%= Classificacao(rB.Classif_Economica, rB.Classif_Alinea, rB.Classif_SubAlinea, Ano) %>>
                             <Descricao><%= rB.Classif_Descricao %></Descricao>
                             <RequisitadoAcumulado><%= Valor(rB.Requisitado_Acumulado) %></RequisitadoAcumulado>
                             <LiquidadoAcumulado><%= Valor(rB.Liquidados_Acumulados) %></LiquidadoAcumulado>
                             <LiquidarMes><%= Valor(rB.Liquidar_Mes) %></LiquidarMes>
                         </Rubrica>)
        Next

        Dim L As New List(Of XElement)
        L.Add(<AplicacaoVerbas><%= Rubricas %></AplicacaoVerbas>)

        If ComOutrosMontantes Then
            Dim Montantes As New List(Of XElement)
            For Each rO As DTOExpPessoalMISIOutrosMontantes In If(D._OutrosMontantesRequisitados, New List(Of DTOExpPessoalMISIOutrosMontantes))
                ' A record with no NIF (0) leaves the attribute out.
                Montantes.Add(<Montante FFinanc=<%= Microsoft.VisualBasic.Left(rO._FF, 3) %> Classificacao=<%= rO._Classificacao %> NIF=<%= If(rO._NIFPessoal = 0, Nothing, CStr(rO._NIFPessoal)) %>>
                                  <Actividade><%= rO._Actividade %></Actividade>
                                  <Valor><%= Valor(rO._Montante) %></Valor>
                              </Montante>)
            Next
            L.Add(<OutrosMontantesRequisitados><%= Montantes %></OutrosMontantesRequisitados>)
        End If

        Return L
    End Function

    Private Function Classificacao(Economica As String, Alinea As String, SubAlinea As String, Ano As Integer) As String
        If Ano < 2020 AndAlso Economica = "010308" Then Alinea = "00"
        Return Economica & Alinea & SubAlinea
    End Function

    Private Function Valor(V As Double) As String
        Return Replace(CStr(Math.Round(V, 2)), ",", ".")
    End Function

End Module
