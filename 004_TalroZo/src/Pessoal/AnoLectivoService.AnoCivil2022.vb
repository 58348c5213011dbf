' Applies the start-of-2022 civil-year data updates to the personnel database, as one private
' routine of the partial AnoLectivoService class. It rewrites the 2022 family allowance brackets
' and rebuilds the national holidays. It clears the salary-processing flag on active career
' progressions and hides any 2022 bracket named '6'. It then returns early for one specific school
' NC code. Otherwise it also rewrites the 2022 salary index values, two overtime coefficients and
' the meal allowance. Each step writes through DALPESSOAL helpers or SQL on the Pessoal
' connection, passing UtilizadorLOG as the modifying user where the call accepts it.
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data

Imports InovarDal
Imports InovarDal.SubSonicHelper

Imports System
Imports System.Linq
Imports System.Data
Imports System.Data.SqlClient
Imports SubSonic
Imports SubSonic.Sugar

Imports System.ServiceModel

Imports i9.Services
Imports i9.Services.CredentialManager

Namespace Pessoal
Partial Public Class AnoLectivoService
    ''' <summary>
    ''' The steps run in a fixed order that matters: the early return partway down means everything
    ''' before it is applied to every database, while the salary values after it are skipped where
    ''' the school NC matches.
    ''' </summary>
    Private Sub CheckAtualizacoesNovoAnoCivil_2022(ByVal UtilizadorLOG As String)

        '############################################################
        'Tabela Subsidio Familiar
        '############################################################
        'Ano 2022
        'Para o ano de 2022 a tabela não foi alterada.
        'Logo não é necessário nenhuma atualização
        'Contudo apenas para garantir também aqui faço as atualizações
        'Ainda que os valores destes campos não tenham sido alterados,
        'Os valores de limiares e montante não teve alterações,
        'Isto para evitar que alguma alteração manual leve a valores incorrectos.

        '############################################################

        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2022, "LimiteInferior", 0, UtilizadorLOG)
        ' Bracket 1 runs from 0 to 3071.67, and each later bracket starts one cent above the
        ' previous upper limit (3071.67 + 0.01 = 3071.68 for bracket 2). This keeps the ranges
        ' contiguous and non-overlapping at cent precision.
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2022, "LimiteSuperior", 3071.67, UtilizadorLOG)
        ' The Entre12e36Meses and Maior12Meses amounts are set only for brackets 1 and 2; brackets
        ' 3 to 5 receive limits only.
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2022, "Entre12e36Meses", 50, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2022, "Maior12Meses", 41, UtilizadorLOG)

        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2022, "LimiteInferior", 3071.68, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2022, "LimiteSuperior", 6143.34, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2022, "Entre12e36Meses", 50, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2022, "Maior12Meses", 41, UtilizadorLOG)

        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2022, "LimiteInferior", 6143.35, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2022, "LimiteSuperior", 10443.68, UtilizadorLOG)

        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2022, "LimiteInferior", 10443.69, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2022, "LimiteSuperior", 15358.35, UtilizadorLOG)

        ' Bracket 5 gets only a lower limit, so its upper limit keeps whatever value is already
        ' stored.
        DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2022, "LimiteInferior", 15358.36, UtilizadorLOG)

        '############################################################

        ''############################################################
        'Feriados
        ''############################################################

        'Feriados já criados no ano de 2022
        Dim strSQL As String = "DELETE FROM " & DALPESSOAL.Tables.TabFeriado & " WHERE" &
                                            " (" & DALPESSOAL.TabFeriado.AnoCivilColumn.QualifiedName & " = 2022)" &
                                            " AND (ISNULL(" & DALPESSOAL.TabFeriado.FeriadoMunicipalColumn.QualifiedName & ",0) = 0)"
        ' The DELETE removes only 2022 holidays whose FeriadoMunicipal is null or 0 (ISNULL maps
        ' null to 0). Municipal holidays therefore survive, and the calls below start from an
        ' empty set of non-municipal 2022 holidays.
        SQL.X(ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.EmptyParam)

        ' Each date is built with New Date(...).Date, so the time part is midnight. The year
        ' argument matches the dates, so the entries fall inside the AnoCivil = 2022 set that the
        ' DELETE above clears on a later run.
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 1, 1).Date, "Ano Novo", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 4, 15).Date, "Sexta-Feira Santa", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 4, 17).Date, "Páscoa", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 4, 25).Date, "Dia da Liberdade", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 5, 1).Date, "Dia do Trabalhador", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 6, 10).Date, "Dia de Portugal", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 6, 16).Date, "Corpo de Deus", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 8, 15).Date, "Nossa Senhora da Assunção", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 10, 5).Date, "Implantação da República", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 11, 1).Date, "Dia de Todos os Santos", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 12, 1).Date, "Restauração da Independência", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 12, 8).Date, "Imaculada Conceição", 1, 1, 1, 0, 1, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2022, New Date(2022, 12, 25).Date, "Natal", 1, 1, 1, 0, 1, UtilizadorLOG)


        '############################################################


        'Passo o valor de processamento do vencimento mensal
        'a zeros para todas as alterações de vencimento
        strSQL = "SELECT " & DALPESSOAL.PessoalProgressaoCarreira.Pk_PessoalProgressaoCarreiraColumn.QualifiedName & " "
        ' The INNER JOIN limits the reset to progressions whose Fk_Pessoal matches an existing
        ' Pessoal row; progressions without one keep their flag.
        strSQL = strSQL & "FROM " & DALPESSOAL.Tables.PessoalProgressaoCarreira & " INNER JOIN "
        strSQL = strSQL & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.PessoalProgressaoCarreira.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        strSQL = strSQL & "WHERE (" & DALPESSOAL.PessoalProgressaoCarreira.AtivoParaVencimentoColumn.QualifiedName & " <> 0)"
        Dim dtAlteracoes As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.EmptyParam)
        ' Each selected row gets its own parameterised UPDATE by primary key. DataRows.Try falls
        ' back to 0 when the key column cannot be read.
        For Each oRow As DataRow In dtAlteracoes.Rows
            strSQL = "UPDATE " & DALPESSOAL.Tables.PessoalProgressaoCarreira &
                          " SET " & DALPESSOAL.PessoalProgressaoCarreira.Columns.AtivoParaVencimento & " = 0, " &
                                         "ModifiedON = GETDATE(), " &
                                         "ModifiedBy = @UtilizadorLOG " &
           "WHERE (" & DALPESSOAL.PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira & " = @PkProgressaoCarreira) "
            SQL.X(ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("UtilizadorLOG", UtilizadorLOG),
                                                                     SQL.Parameter("PkProgressaoCarreira", DataRows.Try(oRow, "Pk_PessoalProgressaoCarreira", 0)))
        Next

        strSQL = "SELECT PK_TabelaSubsidioFamiliar FROM TabelaSubsidioFamiliar "
        strSQL = strSQL & "WHERE (AnoCivil = 2022) AND (NomeEscalao = '6') "
        dtAlteracoes = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.EmptyParam)
        For Each oRow As DataRow In dtAlteracoes.Rows
            ' Matching rows are hidden rather than deleted: AnoCivil 2022 becomes -2022 and
            ' NomeEscalao '6' becomes '-6'. Lookups by year 2022 or name '6' then no longer find
            ' them, and a second run selects nothing to change.
            strSQL = "UPDATE TabelaSubsidioFamiliar" &
                      " SET AnoCivil = -1 * AnoCivil," &
                      " NomeEscalao = '-' + NomeEscalao, " &
                      " ModifiedON = GETDATE()," &
                      " ModifiedBy = @UtilizadorLOG" &
                   " WHERE (PK_TabelaSubsidioFamiliar = @PkTabelaSubsidioFamiliar) "
            SQL.X(ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("UtilizadorLOG", UtilizadorLOG),
                                                                     SQL.Parameter("PkTabelaSubsidioFamiliar", DataRows.Try(oRow, "PK_TabelaSubsidioFamiliar", 0)))
        Next

        strSQL = "SELECT NC FROM Escola GROUP BY NC"
        dtAlteracoes = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.EmptyParam)
        ' An empty Escola table skips the check and lets the routine continue.
        If dtAlteracoes.Rows.Count > 0 Then
            ' Only the first row of the grouped NC list is compared, and an unreadable NC defaults
            ' to "0", which does not match. On a match the routine returns here with everything
            ' above already applied, skipping the salary index, overtime coefficients and meal
            ' allowance.
            If DataRows.Try(Of String)(dtAlteracoes.Rows(0), "NC", "0") = "600063500" Then
                Exit Sub
            End If
        End If

        '############################################################
        'Vencimentos
        'Alterar os Indices de Valorização para 2022
        '############################################################
        'Indice100Docentes = 912.91 €
        'Indice100NDocentes = 344.62 €
        'Indice100HorasExtras = 886.13 €

        'Coeficiente do calculo das horas Extraordinárias
        'Coef_D_1Noct = 1.56
        'Coef_D_2Noct = 1.88

        'Para o ano de 2022 não existe qualquer alteração ao Indice 100% de Vencimentos.
        'Logo não é necessário nenhuma atualização
        'Contudo apenas para garantir também aqui faço as atualizações
        'Ainda que os valores destes campos não tenham sido alterados,
        'Isto para evitar que alguma alteração manual leve a valores incorrectos.

        '############################################################

        DALPESSOAL.ActualizacoesFuncoes.RectificaValoresTabelaDadosGeraisVencimentos(2022, "Indice100Docentes", 912.91, UtilizadorLOG)
        ' Each index value is written for year 2022 with the user logged, replacing any manual
        ' edit with the fixed value.
        DALPESSOAL.ActualizacoesFuncoes.RectificaValoresTabelaDadosGeraisVencimentos(2022, "Indice100NDocentes", 344.62, UtilizadorLOG)
        DALPESSOAL.ActualizacoesFuncoes.RectificaValoresTabelaDadosGeraisVencimentos(2022, "Indice100HorasExtras", 886.13, UtilizadorLOG)

        ' Unlike the index calls above, these coefficient updates take no UtilizadorLOG argument.
        DALPESSOAL.ActualizacoesFuncoes.RectificaCoeficienteHorasExtrasTabelasGeraisVencimentos(2022, "Coef_D_1Noct", 1.56)
        DALPESSOAL.ActualizacoesFuncoes.RectificaCoeficienteHorasExtrasTabelasGeraisVencimentos(2022, "Coef_D_2Noct", 1.88)

        'Alteração do Subsidio de Refeição

        Dim dsTabelaDadosGeraisVencimentos = DALPESSOAL.DB.Select(DALPESSOAL.TabelaDadosGeraisVencimento.Columns.Pk_TabelaDadosGeraisVencimento).From(DALPESSOAL.TabelaDadosGeraisVencimento.Schema).
                                                    Where(DALPESSOAL.TabelaDadosGeraisVencimento.AnoCivilColumn).IsEqualTo(2022).ExecuteDataSet

        Dim PkDadosGerais As Integer = 0
        ' When no 2022 row exists, PkDadosGerais stays 0 and the meal allowance is left untouched.
        ' When several rows exist, only the first one returned is updated.
        If dsTabelaDadosGeraisVencimentos.Tables(0).Rows.Count > 0 Then
            PkDadosGerais = DataRows.Try(dsTabelaDadosGeraisVencimentos.Tables(0).Rows(0), "Pk_TabelaDadosGeraisVencimento", 0)
        End If
        If PkDadosGerais <> 0 Then
            Dim oTabGeraisVencimentos As New DALPESSOAL.TabelaDadosGeraisVencimento(PkDadosGerais)
            ' Loading by key yields a new, unsaved object when no row matched. The IsNew check
            ' then skips Save, so no fresh record is inserted.
            If Not oTabGeraisVencimentos.IsNew Then
                ' Only SubsidioRefeicao changes, set to 5.2; UtilizadorLOG is passed to Save.
                oTabGeraisVencimentos.SubsidioRefeicao = 5.2
                oTabGeraisVencimentos.Save(UtilizadorLOG)
            End If
        End If

    End Sub

End Class
End Namespace
