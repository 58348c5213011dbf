' Applies the 2024 calendar-year updates to the Pessoal database inside the partial
' AnoLectivoService class. The steps run in a fixed order. First it rebuilds the non-municipal
' 2024 holidays and clears AtivoParaVencimento on career-progression rows. Then it rewrites the
' family allowance and disability bonus tables. Last, unless the first NC value read from Escola
' matches one specific number, it moves the minimum wage and the salary tables to their 2024
' amounts. Each database call goes through SQL.X/SQL.Q or a helper, and most helpers receive
' UtilizadorLOG.
Imports System.Data.Common

Imports Integra
Imports Integra.Library.Extensions
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports i9.Tools.Extensions
Imports Integra.SisoDb

Imports MilaLia.Core
Imports InovarDal
Imports InovarDal.SubSonicHelper

Imports i9.Core.Utils
Imports System.Data.SqlClient
Imports MilaLia.Culture

Namespace Pessoal
    Partial Public Class AnoLectivoService

#Region "Actualizações 2024"
        ''' <summary>
        ''' UtilizadorLOG is passed to nearly every helper and is bound as ModifiedBy in the
        ''' progression UPDATE. Each call opens its work through
        ''' ConnString.SubsonicProviderHelpers.Pessoal, and the method returns nothing.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2024(UtilizadorLOG As String)

            ' Removes only 2024 holidays whose FeriadoMunicipal is NULL or 0. Municipal holidays
            ' survive, and the national list below is recreated on top of an empty national set
            ' for that year.
            Dim query = "DELETE FROM " & DALPESSOAL.Tables.TabFeriado & " WHERE (" & DALPESSOAL.TabFeriado.AnoCivilColumn.QualifiedName & " = 2024) AND (ISNULL(" & DALPESSOAL.TabFeriado.FeriadoMunicipalColumn.QualifiedName & ",0) = 0)"
            SQL.X(ConnString.SubsonicProviderHelpers.Pessoal, query)

            ' All thirteen calls share the year 2024 and the same trailing flags 1, 1, 1, 0, 1.
            ' Only the date and the name differ, so a new holiday follows the same pattern.
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 1, 1).Date, "Ano Novo", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 3, 29).Date, "Sexta-Feira Santa", 1, 1, 1, 0, 1, UtilizadorLOG)
            ' Sexta-Feira Santa and Páscoa are fixed dates here (29 and 31 March 2024), not
            ' computed. Another year needs its own movable dates.
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 3, 31).Date, "Páscoa", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 4, 25).Date, "Dia da Liberdade", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 5, 1).Date, "Dia do Trabalhador", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 6, 10).Date, "Dia de Portugal", 1, 1, 1, 0, 1, UtilizadorLOG)
            ' Corpo de Deus sits out of calendar order, which has no effect since each call stands
            ' alone. Its date is Easter plus 60 days: 31 March + 60 days = 30 May.
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 5, 30).Date, "Corpo de Deus", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 8, 15).Date, "Nossa Senhora da Assunção", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 10, 5).Date, "Implantação da República", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 11, 1).Date, "Dia de Todos os Santos", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 12, 1).Date, "Restauração da Independência", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 12, 8).Date, "Imaculada Conceição", 1, 1, 1, 0, 1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2024, New DateTime(2024, 12, 25).Date, "Natal", 1, 1, 1, 0, 1, UtilizadorLOG)

            ' Selects the key of every progression row flagged AtivoParaVencimento. The INNER JOIN
            ' keeps only rows whose Fk_Pessoal matches an existing Pessoal record, so orphan rows
            ' keep their flag.
            query = "SELECT " & DALPESSOAL.PessoalProgressaoCarreira.Pk_PessoalProgressaoCarreiraColumn.QualifiedName & " "
            query = query & "FROM " & DALPESSOAL.Tables.PessoalProgressaoCarreira & " INNER JOIN "
            query = query & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.PessoalProgressaoCarreira.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            query = query & "WHERE (" & DALPESSOAL.PessoalProgressaoCarreira.AtivoParaVencimentoColumn.QualifiedName & " <> 0)"

            Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, query)

            ' Runs one UPDATE per selected row, clearing the flag and stamping ModifiedON with the
            ' server time and ModifiedBy with the user. If the result is empty, no update runs.
            For Each row As DataRow In dt.Rows
                query = "UPDATE " & DALPESSOAL.Tables.PessoalProgressaoCarreira
                query = query & " SET " & DALPESSOAL.PessoalProgressaoCarreira.Columns.AtivoParaVencimento & " = 0, ModifiedON = GETDATE(), "
                query = query & "ModifiedBy = @UtilizadorLOG "
                query = query & "WHERE (" & DALPESSOAL.PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira & " = @PkPessoalProgressaoCarreira) "

                ' The key is read with row.Try and falls back to 0 when the column cannot be read.
                ' The user name and key are bound as parameters rather than concatenated.
                SQL.X(ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG), _
                    SQL.Parameter(Of Integer)("PkPessoalProgressaoCarreira", row.Try("Pk_PessoalProgressaoCarreira", 0)))
            Next

            ' ABONO FAMILIA

            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2024, 0, 3102.4, 183.03, 72, 72, UtilizadorLOG)
            ' Each band's lower bound is one cent above the previous band's upper bound. For
            ' example, 5000 lies between 3102.41 and 6204.8, which is band 2 with 154.92. Amounts
            ' fall as the band rises.
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2024, 3102.41, 6204.8, 154.92, 72, 72, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2024, 6204.81, 10548.16, 126.57, 56.86, 52.09, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2024, 10548.17, 15512, 84.75, 42.91, 0, UtilizadorLOG)
            ' Bands 5 and 6 both start at 15512.01 and carry only zero amounts. They differ only
            ' in their upper bound.
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2024, 15512.01, 999999.99, 0, 0, 0, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("6", 2024, 15512.01, 99999999.0, 0, 0, 0, UtilizadorLOG)

            'Tabela de bonificações
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2024, 0, 13, 0, 13, "Até aos 14 anos", 71.1, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2024, 14, 17, 14, 17, "Dos 14 aos 18 anos", 103.56, UtilizadorLOG)
            DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2024, 18, 23, 18, 23, "Dos 18 aos 24 anos", 138.61, UtilizadorLOG)

            'ACTUALIZACOES OGS 2024
            query = "SELECT NC FROM Escola GROUP BY NC"

            ' GROUP BY NC yields one row per distinct NC value in Escola.
            dt = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, query)

            If dt.Rows.Count > 0 Then
                ' Only the first row is compared, and with no ORDER BY that row is whichever the
                ' server returns first. A matching value ends the method here, so everything below
                ' is skipped. The holiday, progression, allowance and bonus steps above have
                ' already run. An empty Escola lets the updates continue.
                If dt.Rows(0).Try(Of String)("NC", "0") = "600063500" Then Exit Sub
            End If

            ' Alterar Salário Minimo para 820,00
            ' Alterar Salário Mínimo para 821,83

            '-> Actualizar Salário Minimo
            '-> Actualizar Tabela de Escalões
            '-> Actualizar Vencimento Base a partir do escalão 1 (para Pessoal e Historico)

            UpdateSalarioMinimo(769.2, 820, UtilizadorLOG, 2024)

            ' The second call starts from 820, the value the previous call ended on, so the pair
            ' forms a chain from 769.2 to 821.83. Keeping this order keeps that chain intact.
            UpdateSalarioMinimo(820, 821.83, UtilizadorLOG, 2024)


            ' Each call pairs an index with its 2024 amount, and the trailing note repeats that
            ' amount. The index values rise from 167 to 370 and the amounts rise with them.
            UpdateValoresTabelaEscaloes_D(167, -10, 1657.53, UtilizadorLOG, 2024) '1657.53      
            UpdateValoresTabelaEscaloes_D(188, -10, 1854.09, UtilizadorLOG, 2024) '1854.09      
            UpdateValoresTabelaEscaloes_D(205, -10, 2016.85, UtilizadorLOG, 2024) '2016.85      
            UpdateValoresTabelaEscaloes_D(218, -10, 2141.31, UtilizadorLOG, 2024) '2141.31      
            UpdateValoresTabelaEscaloes_D(235, -10, 2304.07, UtilizadorLOG, 2024) '2304.07      
            UpdateValoresTabelaEscaloes_D(245, -10, 2399.80, UtilizadorLOG, 2024) '2399.80    
            UpdateValoresTabelaEscaloes_D(272, -10, 2658.30, UtilizadorLOG, 2024) '2658.3      
            UpdateValoresTabelaEscaloes_D(299, -10, 2919.83, UtilizadorLOG, 2024) '2919.83      
            UpdateValoresTabelaEscaloes_D(340, -10, 3320.22, UtilizadorLOG, 2024) '3320.22      
            UpdateValoresTabelaEscaloes_D(370, -10, 3613.16, UtilizadorLOG, 2024) '3613.16        

            ' Index 167 gets 1657.53 here too, matching the first call above. Indices 151, 126,
            ' 112 and 89 are set only through this routine.
            UpdateVencimentoBaseDocente(167, 1657.53, UtilizadorLOG, 2024)
            UpdateVencimentoBaseDocente(151, 1508.81, UtilizadorLOG, 2024)
            UpdateVencimentoBaseDocente(126, 1276.43, UtilizadorLOG, 2024)
            UpdateVencimentoBaseDocente(112, 1146.3, UtilizadorLOG, 2024)
            UpdateVencimentoBaseDocente(89, 932.52, UtilizadorLOG, 2024)

            ' The overload with five arguments takes a position string, a category name matched as
            ' written, the amount, the user and the year. Positions 1 to 5 all get 821.83, the
            ' minimum wage set just above.
            UpdateValoresTabelaEscaloes("1", "ASSISTENTE OPERACIONAL", 821.83, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("2", "ASSISTENTE OPERACIONAL", 821.83, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("3", "ASSISTENTE OPERACIONAL", 821.83, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("4", "ASSISTENTE OPERACIONAL", 821.83, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("5", "ASSISTENTE OPERACIONAL", 821.83, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("6", "ASSISTENTE OPERACIONAL", 869.84, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("7", "ASSISTENTE OPERACIONAL", 922.47, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("8", "ASSISTENTE OPERACIONAL", 961.4, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("9", "ASSISTENTE OPERACIONAL", 1017.56, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("10", "ASSISTENTE OPERACIONAL", 1070.19, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("11", "ASSISTENTE OPERACIONAL", 1122.84, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("12", "ASSISTENTE OPERACIONAL", 1175.46, UtilizadorLOG, 2024)

            ' Encarregado positions 8 to 12 reuse the amounts given to Assistente Operacional at
            ' the same positions. For example, position 8 gets 961.4 in both.
            UpdateValoresTabelaEscaloes("8", "ENCARREGADO OPERACIONAL", 961.4, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("9", "ENCARREGADO OPERACIONAL", 1017.56, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("10", "ENCARREGADO OPERACIONAL", 1070.19, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("11", "ENCARREGADO OPERACIONAL", 1122.84, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("12", "ENCARREGADO OPERACIONAL", 1175.46, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("13", "ENCARREGADO OPERACIONAL", 1228.09, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("14", "ENCARREGADO OPERACIONAL", 1280.72, UtilizadorLOG, 2024)

            ' Positions 5 and 7 both get 922.47. From position 8 on, the amounts match the other
            ' categories at the same position number.
            UpdateValoresTabelaEscaloes("5", "ASSISTENTE TÉCNICO", 922.47, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("7", "ASSISTENTE TÉCNICO", 922.47, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("8", "ASSISTENTE TÉCNICO", 961.4, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("9", "ASSISTENTE TÉCNICO", 1017.56, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("10", "ASSISTENTE TÉCNICO", 1070.19, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("11", "ASSISTENTE TÉCNICO", 1122.84, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("12", "ASSISTENTE TÉCNICO", 1175.46, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("13", "ASSISTENTE TÉCNICO", 1228.09, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("14", "ASSISTENTE TÉCNICO", 1280.72, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("15", "ASSISTENTE TÉCNICO", 1333.35, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("16", "ASSISTENTE TÉCNICO", 1385.99, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("17", "ASSISTENTE TÉCNICO", 1438.62, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("18", "ASSISTENTE TÉCNICO", 1491.25, UtilizadorLOG, 2024)

            ' Coordenador positions are not consecutive. Each one shares its amount with the same
            ' position in Assistente Técnico or Técnico Superior, for example 15 at 1333.35.
            UpdateValoresTabelaEscaloes("15", "COORDENADOR TÉCNICO", 1333.35, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("17", "COORDENADOR TÉCNICO", 1438.62, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("20", "COORDENADOR TÉCNICO", 1596.52, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("22", "COORDENADOR TÉCNICO", 1701.78, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("23", "COORDENADOR TÉCNICO", 1754.41, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("24", "COORDENADOR TÉCNICO", 1807.04, UtilizadorLOG, 2024)

            ' Técnico Superior positions step by four up to 40 and by three after that. The
            ' amounts up to 24 equal those used at the same positions elsewhere.
            UpdateValoresTabelaEscaloes("12", "TÉCNICO SUPERIOR", 1175.46, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("16", "TÉCNICO SUPERIOR", 1385.99, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("20", "TÉCNICO SUPERIOR", 1596.52, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("24", "TÉCNICO SUPERIOR", 1807.04, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("28", "TÉCNICO SUPERIOR", 2023.89, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("32", "TÉCNICO SUPERIOR", 2240.74, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("36", "TÉCNICO SUPERIOR", 2457.57, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("40", "TÉCNICO SUPERIOR", 2674.43, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("43", "TÉCNICO SUPERIOR", 2838.52, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("46", "TÉCNICO SUPERIOR", 3004.4, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("49", "TÉCNICO SUPERIOR", 3170.28, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("52", "TÉCNICO SUPERIOR", 3336.16, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("55", "TÉCNICO SUPERIOR", 3502.05, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("58", "TÉCNICO SUPERIOR", 3667.94, UtilizadorLOG, 2024)

            ' The substitution category below repeats these seven amounts position by position. A
            ' change to one list needs the same change in the other.
            UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1403.54, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1473.71, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1578.97, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1736.87, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1789.49, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1861.25, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1987.76, UtilizadorLOG, 2024)

            UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1403.54, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1473.71, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1578.97, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1736.87, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1789.49, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1861.25, UtilizadorLOG, 2024)
            UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1987.76, UtilizadorLOG, 2024)

            UpdatePosRemunTabelaEscaloes("16", "TÉCNICO SUPERIOR", 1, UtilizadorLOG)

            ' The eight-argument overload takes two positions, 12 and 16, and two further numbers,
            ' 290 and 350, with the category and 1385.99. That amount is the one already set for
            ' position 16.
            UpdateValoresTabelaEscaloes("12", "16", 290, 350, "TÉCNICO SUPERIOR", 1385.99, UtilizadorLOG, 2024)

        End Sub
#End Region

    End Class
End Namespace
