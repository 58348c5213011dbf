' Applies the calendar-year 2025 changes to the personnel database in one sequential pass, passing
' UtilizadorLOG to every call and writing it as ModifiedBy in the progression update. It rebuilds
' the non-municipal 2025 holidays, clears the salary-active flag on career-progression rows, and
' rewrites the family-allowance brackets and disability bonus age ranges. It then reads the NC
' value from Escola, and for one specific value it stops there. Otherwise it goes on to set the
' minimum wage, the teacher index amounts and base pay, and the pay-position amounts for each
' non-teaching career. The only state shared between sections is the reused Query and dtLst
' variables.
Imports System.Configuration.ConfigurationManager
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports System.Data.SqlClient
Imports System.IO.Path
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Types
Imports MilaLia.Core.Web
Imports MilaLia.i9.Services.API
Imports MilaLia.i9.Services.Manuais.ManuaisAD
Imports MilaLia.Reporting

Imports MilaLia.Core.SQL
Imports ServiceStack

Imports TalroZo.Pessoal
Imports TalroZo.Comum

Namespace Pessoal


    Partial Public Class AnoLectivoService

        ''' <summary>
        ''' Sections run in a fixed order, and the early Return in the subsidies region depends on
        ''' that order. Holidays, progression and subsidy changes are always applied before that
        ''' check, while the salary tables are applied only when the check passes. The method
        ''' returns nothing and leaves errors to its caller.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2025(UtilizadorLOG As String)

#Region " Feriados "

            ' Only 2025 rows whose municipal flag is NULL or 0 are removed, so municipal holidays
            ' stay in place. The delete runs first so that the non-municipal 2025 rows come only
            ' from the CriaFeriado calls below.
            Dim Query As String = "DELETE FROM " & Tables.TabFeriado
            Query &= " WHERE (" & TabFeriado.AnoCivilColumn.QualifiedName & " = 2025) AND (ISNULL(" & TabFeriado.FeriadoMunicipalColumn.QualifiedName & ",0) = 0)"
            SQL.X(SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)

            ' Each of the 13 calls passes the year, the date, the name and the same five trailing
            ' values (1, 1, 1, 0, 1). The movable dates follow Easter on 20 April: Good Friday is
            ' two days earlier on 18 April, and Corpo de Deus is 60 days later on 19 June.
            ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 1, 1).Date, "Ano Novo", 1, 1, 1, 0, 1, UtilizadorLOG) : ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 4, 18).Date, "Sexta-Feira Santa", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 4, 20).Date, "Páscoa", 1, 1, 1, 0, 1, UtilizadorLOG) : ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 4, 25).Date, "Dia da Liberdade", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 5, 1).Date, "Dia do Trabalhador", 1, 1, 1, 0, 1, UtilizadorLOG) : ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 6, 10).Date, "Dia de Portugal", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 6, 19).Date, "Corpo de Deus", 1, 1, 1, 0, 1, UtilizadorLOG) : ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 8, 15).Date, "Nossa Senhora da Assunção", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 10, 5).Date, "Implantação da República", 1, 1, 1, 0, 1, UtilizadorLOG) : ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 11, 1).Date, "Dia de Todos os Santos", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 12, 1).Date, "Restauração da Independência", 1, 1, 1, 0, 1, UtilizadorLOG) : ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 12, 8).Date, "Imaculada Conceição", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2025, New Date(2025, 12, 25).Date, "Natal", 1, 1, 1, 0, 1, UtilizadorLOG)

#End Region

#Region " Progressão "

            ' The inner join keeps only progression rows that point at an existing Pessoal row.
            ' Any nonzero AtivoParaVencimento counts as active, and the query does not filter by
            ' year.
            Query = "SELECT " & PessoalProgressaoCarreira.Pk_PessoalProgressaoCarreiraColumn.QualifiedName & " "
            Query &= "FROM " & Tables.PessoalProgressaoCarreira & " INNER JOIN "
            Query &= Tables.Pessoal & " ON " & PessoalProgressaoCarreira.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            Query &= "WHERE (" & PessoalProgressaoCarreira.AtivoParaVencimentoColumn.QualifiedName & " <> 0)"
            Dim dtLst As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)
            For Each dr As DataRow In dtLst.Rows
                ' Each selected row is updated one at a time by primary key, and ModifiedON is set
                ' from the server clock. After a run no row stays active, so running again finds
                ' nothing to update.
                Query = "UPDATE " & Tables.PessoalProgressaoCarreira & " SET " & PessoalProgressaoCarreira.Columns.AtivoParaVencimento & " = 0, " &
                    "ModifiedON = GETDATE(), ModifiedBy = @UtilizadorLOG " &
                    "WHERE (" & PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira & " = @PkPessoalProgressaoCarreira) "
                ' If the key column cannot be read, 0 is passed as the key.
                SQL.X(SubsonicProviderHelpers.Pessoal, Query, SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG), _
                                                   SQL.Parameter(Of Integer)("PkPessoalProgressaoCarreira", DataRows.Try(Of Integer)(dr, "Pk_PessoalProgressaoCarreira", 0)))
            Next

#End Region

#Region " Historico, Subsidios e Contas Correntes "

            ' Brackets "1" to "4" are contiguous, each starting 0.01 above the previous upper
            ' limit. For example, 3363.01 falls in bracket "1", 3363.02 in "2", and 6726.03 in
            ' "3". The last three amounts fall as the bracket rises, and in bracket "4" the third
            ' amount is 0.
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2025, 0, 3363.01, 186.87, 73.51, 73.51, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2025, 3363.02, 6726.02, 158.17, 73.51, 73.51, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2025, 6726.03, 11434.23, 129.23, 58.05, 53.18, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2025, 11434.24, 16815.05, 86.53, 43.81, 0, UtilizadorLOG)
            ' Brackets "5" and "6" both start at 16815.06 with all amounts 0. Only their upper
            ' limits differ: 999999.99 and 99999999.
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2025, 16815.06, 999999.99, 0, 0, 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("6", 2025, 16815.06, 99999999, 0, 0, 0, UtilizadorLOG)

            ' Each age range is passed twice, as 0–13, 14–17 and 18–23, followed by a label and an
            ' amount. The label's upper age is one above the numeric limit, so "Dos 14 aos 18
            ' anos" ends at 17.
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2025, 0, 13, 0, 13, "Até aos 14 anos", 72.59, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2025, 14, 17, 14, 17, "Dos 14 aos 18 anos", 105.73, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2025, 18, 23, 18, 23, "Dos 18 aos 24 anos", 141.52, UtilizadorLOG)

            ' NC is grouped so that each distinct value appears once, and the result table is
            ' reused in dtLst.
            Query = "SELECT NC FROM Escola GROUP BY NC"
            dtLst = SQL.Q(SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)
            If dtLst.Rows.Count > 0 Then
                ' Only the first row is tested, and a missing value is read as "0". When it equals
                ' this literal, the method returns before any salary table is touched. An empty
                ' result lets execution continue to the salary tables.
                If DataRows.Try(Of String)(dtLst.Rows(0), "NC", "0") = "600063500" Then
                    Return
                End If
            End If

#End Region

#Region " Tabelas Salariais "

            'Salario Mínimo
            UpdateSalarioMinimo(821.83, 870.0, UtilizadorLOG, 2025)

            ' 'Docentes
            Query = "select distinct idcategoria "
            ' The query finds distinct negative idcategoria values reached through the employee's
            ' escalão and its group. It counts only teachers ('S') who are not deleted and whose
            ' Activo is nonzero; a NULL in either flag is treated as 0.
            Query &= "from pessoal inner join PessoalEscaloes on PK_Pessoal = IDFuncionario inner join Escaloes on pk_escaloes=idescalao inner join grupoescalao on idgrupoescalao=pk_grupoescalao "
            Query &= "where pessoal.docente = 'S' and isnull(pessoal.deleted,0) = 0 and isnull(pessoal.Activo,0) <> 0 and (idcategoria < 0)"
            dtLst = SQL.Q(SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)
            For Each dr As DataRow In dtLst.Rows
                Dim idCategoria As Integer = DataRows.Try(Of Integer)(dr, "idcategoria", 0)
                ' The same twelve index/amount pairs are applied to every category found. Each
                ' pair sets one index to one amount, for example index 167 to 1714.11 and index
                ' 370 to 3690.84. If no category matches, this loop does nothing.
                UpdateValoresTabelaEscaloes_D(167, idCategoria, 1714.11, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes_D(188, idCategoria, 1910.67, UtilizadorLOG, 2025)
                UpdateValoresTabelaEscaloes_D(205, idCategoria, 2073.43, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes_D(218, idCategoria, 2197.89, UtilizadorLOG, 2025)
                UpdateValoresTabelaEscaloes_D(235, idCategoria, 2360.65, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes_D(245, idCategoria, 2456.38, UtilizadorLOG, 2025)
                UpdateValoresTabelaEscaloes_D(272, idCategoria, 2715.45, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes_D(299, idCategoria, 2982.61, UtilizadorLOG, 2025)
                UpdateValoresTabelaEscaloes_D(340, idCategoria, 3391.6, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes_D(370, idCategoria, 3690.84, UtilizadorLOG, 2025)
                ' The last four pairs (151, 126, 112, 89) are listed after the ascending run. Each
                ' call names its index explicitly, so the order does not affect which amount goes
                ' where.
                UpdateValoresTabelaEscaloes_D(151, idCategoria, 1565.39, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes_D(126, idCategoria, 1333.01, UtilizadorLOG, 2025)
                UpdateValoresTabelaEscaloes_D(112, idCategoria, 1202.88, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes_D(89, idCategoria, 986.1, UtilizadorLOG, 2025)
            Next dr

            ' These calls sit outside the category loop, so they run exactly once even when no
            ' teacher category was found. The index/amount pairs must match the ones used in the
            ' loop above; changing an amount in one list without the other leaves the two tables
            ' out of step.
            UpdateVencimentoBaseDocente(167, 1714.11, UtilizadorLOG, 2025) : UpdateVencimentoBaseDocente(188, 1910.67, UtilizadorLOG, 2025)
            UpdateVencimentoBaseDocente(205, 2073.43, UtilizadorLOG, 2025) : UpdateVencimentoBaseDocente(218, 2197.89, UtilizadorLOG, 2025)
            UpdateVencimentoBaseDocente(235, 2360.65, UtilizadorLOG, 2025) : UpdateVencimentoBaseDocente(245, 2456.38, UtilizadorLOG, 2025)
            UpdateVencimentoBaseDocente(272, 2715.45, UtilizadorLOG, 2025) : UpdateVencimentoBaseDocente(299, 2982.61, UtilizadorLOG, 2025)
            UpdateVencimentoBaseDocente(340, 3391.6, UtilizadorLOG, 2025) : UpdateVencimentoBaseDocente(370, 3690.84, UtilizadorLOG, 2025)
            UpdateVencimentoBaseDocente(151, 1565.39, UtilizadorLOG, 2025) : UpdateVencimentoBaseDocente(126, 1333.01, UtilizadorLOG, 2025)
            UpdateVencimentoBaseDocente(112, 1202.88, UtilizadorLOG, 2025) : UpdateVencimentoBaseDocente(89, 986.1, UtilizadorLOG, 2025)

            'Assistente Operacional
            UpdateValoresTabelaEscaloes("1", "ASSISTENTE OPERACIONAL", 878.41, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("2", "ASSISTENTE OPERACIONAL", 878.41, UtilizadorLOG, 2025)
            ' Positions "1" to "5" of ASSISTENTE OPERACIONAL all receive 878.41, which is above
            ' the 870.0 passed to UpdateSalarioMinimo. From "6" upwards the amounts rise, ending
            ' at 1232.04 for "12". Positions are passed as text.
            UpdateValoresTabelaEscaloes("3", "ASSISTENTE OPERACIONAL", 878.41, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("4", "ASSISTENTE OPERACIONAL", 878.41, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("5", "ASSISTENTE OPERACIONAL", 878.41, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("6", "ASSISTENTE OPERACIONAL", 926.42, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("7", "ASSISTENTE OPERACIONAL", 979.05, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("8", "ASSISTENTE OPERACIONAL", 1017.98, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("9", "ASSISTENTE OPERACIONAL", 1074.14, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("10", "ASSISTENTE OPERACIONAL", 1126.77, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("11", "ASSISTENTE OPERACIONAL", 1179.42, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("12", "ASSISTENTE OPERACIONAL", 1232.04, UtilizadorLOG, 2025)
            ' ENCARREGADO OPERACIONAL positions "8" to "12" reuse exactly the amounts of the same
            ' ASSISTENTE OPERACIONAL positions, for example "8" at 1017.98. Positions "13" and
            ' "14" extend the scale, so a change to a shared position usually has to be made in
            ' both careers.
            UpdateValoresTabelaEscaloes("8", "ENCARREGADO OPERACIONAL", 1017.98, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("9", "ENCARREGADO OPERACIONAL", 1074.14, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("10", "ENCARREGADO OPERACIONAL", 1126.77, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("11", "ENCARREGADO OPERACIONAL", 1179.42, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("12", "ENCARREGADO OPERACIONAL", 1232.04, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("13", "ENCARREGADO OPERACIONAL", 1284.67, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("14", "ENCARREGADO OPERACIONAL", 1337.3, UtilizadorLOG, 2025)

            ' 'Assistente Técnico
            UpdateValoresTabelaEscaloes("5", "ASSISTENTE TÉCNICO", 979.05, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("7", "ASSISTENTE TÉCNICO", 979.05, UtilizadorLOG, 2025)
            ' ASSISTENTE TÉCNICO positions "5" and "7" both receive 979.05. From "8" to "14" the
            ' amounts match the same-numbered operational positions, and the scale then continues
            ' to "18" at 1547.83.
            UpdateValoresTabelaEscaloes("8", "ASSISTENTE TÉCNICO", 1017.98, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("9", "ASSISTENTE TÉCNICO", 1074.14, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("10", "ASSISTENTE TÉCNICO", 1126.77, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("11", "ASSISTENTE TÉCNICO", 1179.42, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("12", "ASSISTENTE TÉCNICO", 1232.04, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("13", "ASSISTENTE TÉCNICO", 1284.67, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("14", "ASSISTENTE TÉCNICO", 1337.3, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("15", "ASSISTENTE TÉCNICO", 1389.93, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("16", "ASSISTENTE TÉCNICO", 1442.57, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("17", "ASSISTENTE TÉCNICO", 1495.2, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("18", "ASSISTENTE TÉCNICO", 1547.83, UtilizadorLOG, 2025)

            ' 'Coordenador Técnico
            UpdateValoresTabelaEscaloes("15", "COORDENADOR TÉCNICO", 1389.93, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("17", "COORDENADOR TÉCNICO", 1495.2, UtilizadorLOG, 2025)
            ' COORDENADOR TÉCNICO uses only positions "15", "17", "20", "22", "23" and "24".
            ' Positions "15" and "17" repeat the ASSISTENTE TÉCNICO amounts, and "20" and "24"
            ' repeat the TÉCNICO SUPERIOR amounts (1653.1 and 1863.62).
            UpdateValoresTabelaEscaloes("20", "COORDENADOR TÉCNICO", 1653.1, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("22", "COORDENADOR TÉCNICO", 1758.36, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("23", "COORDENADOR TÉCNICO", 1810.99, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("24", "COORDENADOR TÉCNICO", 1863.62, UtilizadorLOG, 2025)

            ' 'Técnico Superior
            UpdateValoresTabelaEscaloes("12", "TÉCNICO SUPERIOR", 1442.57, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("16", "TÉCNICO SUPERIOR", 1442.57, UtilizadorLOG, 2025)
            ' TÉCNICO SUPERIOR positions "12" and "16" share 1442.57, so here "12" does not carry
            ' the operational amount for "12". Later positions are mostly spaced two apart, with
            ' gaps such as "42" to "43" and "49" to "50". The scale ends at "58" with 3746.8.
            UpdateValoresTabelaEscaloes("20", "TÉCNICO SUPERIOR", 1653.1, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("21", "TÉCNICO SUPERIOR", 1705.73, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("24", "TÉCNICO SUPERIOR", 1863.62, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("26", "TÉCNICO SUPERIOR", 1972.04, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("28", "TÉCNICO SUPERIOR", 2080.47, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("30", "TÉCNICO SUPERIOR", 2188.9, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("32", "TÉCNICO SUPERIOR", 2297.32, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("34", "TÉCNICO SUPERIOR", 2405.73, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("36", "TÉCNICO SUPERIOR", 2514.15, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("38", "TÉCNICO SUPERIOR", 2622.59, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("40", "TÉCNICO SUPERIOR", 2731.93, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("42", "TÉCNICO SUPERIOR", 2843.05, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("43", "TÉCNICO SUPERIOR", 2899.55, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("46", "TÉCNICO SUPERIOR", 3068.99, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("49", "TÉCNICO SUPERIOR", 3238.44, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("50", "TÉCNICO SUPERIOR", 3294.93, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("52", "TÉCNICO SUPERIOR", 3407.89, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("54", "TÉCNICO SUPERIOR", 3520.87, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("55", "TÉCNICO SUPERIOR", 3577.34, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("58", "TÉCNICO SUPERIOR", 3746.8, UtilizadorLOG, 2025)

            ' 'Chefe Serviços Administração Escolar
            UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1460.12, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1530.29, UtilizadorLOG, 2025)
            ' The seven CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR positions rise from 1460.12 at "1" to
            ' 2044.34 at "7".
            UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1635.55, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1793.45, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1846.07, UtilizadorLOG, 2025) : UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1917.83, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 2044.34, UtilizadorLOG, 2025)
            ' The (SUBSTITUIÇÃO) category receives, position by position, the same seven amounts
            ' as the main category above. The two blocks have to be edited together to stay equal.
            UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1460.12, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1530.29, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1635.55, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1793.45, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1846.07, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1917.83, UtilizadorLOG, 2025)
            UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 2044.34, UtilizadorLOG, 2025)

#End Region

        End Sub
    End Class

End Namespace
