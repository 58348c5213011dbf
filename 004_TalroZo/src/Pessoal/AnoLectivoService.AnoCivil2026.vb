' Applies the 2026 changes to personnel and payroll data. It rebuilds the year's non-municipal
' holidays and rewrites the family allowance and disability bonus tables. Then, unless the
' school's NC equals one specific value, it raises minimum pay, clears the AtivoParaVencimento
' flag on career progressions, sets the Escola codes and the meal subsidy, and rewrites the pay
' scales. CheckAtualizacoesNovoAnoCivil_2026 drives the sequence and calls UpdateSalarioMinimo
' twice. Before each update, UpdateSalarioMinimo records in D_LOG the rows it is about to change.
' Most steps pass UtilizadorLOG, so changed rows and log entries carry the acting user.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.SQL.convert
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared

Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper

Imports MilaLia.Core.Extensions.Data.DataRows
Imports MilaLia.Core.SQL.BD
Imports MilaLia.Core.HttpClient

Namespace Pessoal

    Partial Public Class AnoLectivoService

        ''' <summary>
        ''' Runs as one fixed sequence, and the order matters. The NC check partway through can end
        ''' the method, so the holiday, family allowance and disability bonus changes above it reach
        ''' every database, while everything after it is skipped for that one NC.
        ''' </summary>
        Private Sub CheckAtualizacoesNovoAnoCivil_2026(UtilizadorLOG As String)

            'DELETE FERIADOS NAO MUNICIPAIS
            Dim SQL As String = "DELETE FROM " & DALPESSOAL.Tables.TabFeriado &
                " WHERE (" & DALPESSOAL.TabFeriado.AnoCivilColumn.QualifiedName & " = 2026) AND (ISNULL(" & DALPESSOAL.TabFeriado.FeriadoMunicipalColumn.QualifiedName & ",0) = 0)"
            ' Only non-municipal 2026 holidays are removed, and ISNULL makes a null
            ' FeriadoMunicipal count as 0. Holidays flagged as municipal survive, and the calls
            ' below start from a year without the previous run's non-municipal rows.
            X(SubsonicProviderHelpers.Pessoal, SQL)

            'ADD NOVOS FERIADOS
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 1, 1).Date, "Ano Novo", 1, 1, 1, 0, 1, UtilizadorLOG)
            ' These dates are fixed for 2026 only. Good Friday on 3 April and Easter on 5 April
            ' follow that year's Easter, so they cannot be copied to another year unchanged.
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 4, 3).Date, "Sexta-Feira Santa", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 4, 5).Date, "Páscoa", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 4, 25).Date, "Dia da Liberdade", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 5, 1).Date, "Dia do Trabalhador", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 6, 10).Date, "Dia de Portugal", 1, 1, 1, 0, 1, UtilizadorLOG)
            ' Corpus Christi falls 60 days after the 5 April Easter (25 days left in April, 31 in
            ' May, 4 in June), so it also moves every year.
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 6, 4).Date, "Corpo de Deus", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 8, 15).Date, "Nossa Senhora da Assunção", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 10, 5).Date, "Implantação da República", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 11, 1).Date, "Dia de Todos os Santos", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 12, 1).Date, "Restauração da Independência", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 12, 8).Date, "Imaculada Conceição", 1, 1, 1, 0, 1, UtilizadorLOG)
            ActualizacoesFuncoes.CriaFeriado(2026, New Date(2026, 12, 25).Date, "Natal", 1, 1, 1, 0, 1, UtilizadorLOG)

            'ALTERAR VALORES FAMILIAR(ABONO DE FAMÍLIA(CRIANÇAS E JOVENS))
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2026, 0, 3564.82, 190.98, 75.13, 75.13, UtilizadorLOG)
            ' Each call passes a band code, the year, a lower and an upper bound and three
            ' amounts. Consecutive bands meet one cent apart (3564.82 then 3564.83, 7129.64 then
            ' 7129.65), so moving one bound means moving the neighbouring band's bound as well.
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2026, 3564.83, 7129.64, 161.65, 75.13, 75.13, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2026, 7129.65, 12120.36, 132.07, 59.33, 54.35, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2026, 12120.37, 17824.1, 88.43, 44.77, 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2026, 17824.11, 999999.99, 0, 0, 0, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("6", 2026, 17824.11, 99999999, 0, 0, 0, UtilizadorLOG)

            'ALTERAR VALORES TABELA DE BONIFICACOES POR DEFICIENCIA
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2026, 0, 13, 0, 13, "Até aos 14 anos", 74.19, UtilizadorLOG)
            ' Ages are given as whole-number limits, each pair passed twice, and consecutive rows
            ' leave no gap (13 then 14, 17 then 18, 23 then 24). The label text differs from the
            ' numbers, e.g. "Dos 14 aos 18 anos" with limits 14 and 17, so the numbers carry the
            ' band.
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2026, 14, 17, 14, 17, "Dos 14 aos 18 anos", 108.06, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2026, 18, 23, 18, 23, "Dos 18 aos 24 anos", 144.63, UtilizadorLOG)
            ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2026, 24, 150, 24, 150, "Mais do que 24 anos", 0, UtilizadorLOG)

            'ALTERAR VALORES SALÁRIO MÍNIMO(PESSOAL/ESCALOES/PROGRESSOES)
            SQL = "SELECT NC FROM Escola GROUP BY NC"
            ' Q's result is read as a DataTable of the distinct NC values in Escola. Only the
            ' first row is compared, with "0" given to Try as its fallback, so an empty table lets
            ' the method carry on.
            Dim DataT = Q(SubsonicProviderHelpers.Pessoal, SQL)
            If DataT.Rows.Count > 0 Then
                If DataT.Rows(0).Try("NC", "0") = "600063500" Then
                    ' Leaving here skips both minimum pay calls, the progression reset, the Escola
                    ' codes, the meal subsidy and all pay scale rewrites. The holiday and
                    ' allowance changes already made are kept.
                    Exit Sub
                End If
            End If

            ' The two calls must run in this order. An Escaloes row at 878.41 moves to 920.00 in
            ' the first call, then matches 920.00 and moves to 934.99 in the second. A Pessoal row
            ' with transitional pay of 900 is raised to 920, then to 934.99, with a D_LOG entry
            ' for each step. Swapping the calls would leave 878.41 scale rows at 920.
            UpdateSalarioMinimo(878.41, 920.0, UtilizadorLOG, 2026)
            UpdateSalarioMinimo(920.0, 934.99, UtilizadorLOG, 2026)

            'DESATIVAR PESSOAL/PROGRESSÕES PARA VENCIMENTO
            SQL = "SELECT " & DALPESSOAL.PessoalProgressaoCarreira.Pk_PessoalProgressaoCarreiraColumn.QualifiedName & " "
            ' Collects the key of every career progression whose AtivoParaVencimento is non-zero.
            ' The inner join to Pessoal means a progression whose Fk_Pessoal has no matching
            ' person is not selected and keeps its flag.
            SQL &= "FROM " & DALPESSOAL.Tables.PessoalProgressaoCarreira & " INNER JOIN "
            SQL &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.PessoalProgressaoCarreira.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            SQL &= "WHERE (" & DALPESSOAL.PessoalProgressaoCarreira.AtivoParaVencimentoColumn.QualifiedName & " <> 0)"
            Dim DataTProg As DataTable = Q(SubsonicProviderHelpers.Pessoal, SQL)
            For Each rowProg As DataRow In DataTProg.Rows
                SQL = "UPDATE " & DALPESSOAL.Tables.PessoalProgressaoCarreira & " " &
                " SET " & DALPESSOAL.PessoalProgressaoCarreira.Columns.AtivoParaVencimento & " = 0, ModifiedON = GETDATE(), ModifiedBy = @UtilizadorLOG " &
                " WHERE (" & DALPESSOAL.PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira & " = @PkPessoalProgressaoCarreira) "
                ' Each progression is cleared by its own UPDATE keyed on its primary key, stamping
                ' ModifiedOn and ModifiedBy. The first parameter goes as its own argument and the
                ' key parameter in the SqlParameter array.
                X(SubsonicProviderHelpers.Pessoal, SQL, Parameter(Of String)("UtilizadorLOG", UtilizadorLOG), New SqlParameter() {Parameter(Of Integer)("PkPessoalProgressaoCarreira", rowProg.Try("Pk_PessoalProgressaoCarreira", 0))})
            Next

            'ATUALIZAR ESCOLA.MINISTERIO
            SQL = "UPDATE Escola SET EscolaMin = '11', EscolaSE = '00', EscolaCap = '05', EscolaDiv = '01', EscolaSub = '00'"
            ' Unlike the other statements, this one goes to BdItem.Sige instead of the Pessoal
            ' provider. With no WHERE clause it writes the five codes to every Escola row there,
            ' and it records no user or modification time.
            X(BdItem.Sige, SQL)

            'ATUALIZAR SUBSIDIO REFEICAO
            SQL = "UPDATE TabelaDadosGeraisVencimentos SET SubsidioRefeicao = 6.15, ModifiedOn = GETDATE(), ModifiedBy = @UtilizadorLOG WHERE (AnoCivil = 2026)"
            ' Only rows with AnoCivil 2026 receive 6.15. If no 2026 row exists in
            ' TabelaDadosGeraisVencimentos yet, the UPDATE changes nothing.
            X(SubsonicProviderHelpers.Pessoal, SQL, Parameter(Of String)("UtilizadorLOG", UtilizadorLOG))

            'ATUALIZAR VENCIMENTOS BASE DOCENTE + TABELA DE SALARIOS ( VERIFICAR PESSOAL / ESCALOES  )
            SQL = "select distinct idcategoria "
            ' Finds the distinct negative idcategoria values reached from teachers (docente = 'S')
            ' through PessoalEscaloes, Escaloes and grupoescalao. ISNULL makes a null deleted
            ' count as not deleted and a null Activo count as inactive, so only active,
            ' non-deleted teachers contribute categories.
            SQL &= "from pessoal inner join PessoalEscaloes on PK_Pessoal = IDFuncionario inner join Escaloes on pk_escaloes=idescalao inner join grupoescalao on idgrupoescalao=pk_grupoescalao "
            SQL &= "where pessoal.docente = 'S' and isnull(pessoal.deleted,0) = 0 and isnull(pessoal.Activo,0) <> 0 and (idcategoria < 0)"
            DataTProg = Q(SubsonicProviderHelpers.Pessoal, SQL)
            For Each row As DataRow In DataTProg.Rows
                ' Each category receives the same fourteen number/amount pairs, e.g. 167 with
                ' 1770.69 and 89 with 1045.68. The pairs are repeated in the
                ' UpdateVencimentoBaseDocente calls below, so a changed amount must be edited in
                ' both lists.
                Dim idcategoria As Integer = row.Try("idcategoria", 0)
                UpdateValoresTabelaEscaloes_D(167, idcategoria, 1770.69, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(188, idcategoria, 1967.25, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(205, idcategoria, 2130.01, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(218, idcategoria, 2254.47, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(235, idcategoria, 2417.23, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(245, idcategoria, 2512.96, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(272, idcategoria, 2773.83, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(299, idcategoria, 3046.74, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(340, idcategoria, 3464.52, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(370, idcategoria, 3770.19, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(151, idcategoria, 1621.97, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(126, idcategoria, 1389.59, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(112, idcategoria, 1259.46, UtilizadorLOG, 2026)
                UpdateValoresTabelaEscaloes_D(89, idcategoria, 1045.68, UtilizadorLOG, 2026)
            Next

            ' These run once whatever the category query returned, so they still apply when no
            ' negative category is found. Their pairs match the loop above one for one.
            UpdateVencimentoBaseDocente(167, 1770.69, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(188, 1967.25, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(205, 2130.01, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(218, 2254.47, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(235, 2417.23, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(245, 2512.96, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(272, 2773.83, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(299, 3046.74, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(340, 3464.52, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(370, 3770.19, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(151, 1621.97, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(126, 1389.59, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(112, 1259.46, UtilizadorLOG, 2026)
            UpdateVencimentoBaseDocente(89, 1045.68, UtilizadorLOG, 2026)

            ' Each call passes a step as text, a career name and a 2026 amount. The first five
            ' ASSISTENTE OPERACIONAL steps all get 934.99, the value the second minimum pay call
            ' moves scale rows to. Amounts recur across careers, e.g. 1074.56 at step 8 for
            ' ASSISTENTE OPERACIONAL, ENCARREGADO OPERACIONAL and ASSISTENTE TÉCNICO.
            UpdateValoresTabelaEscaloes("1", "ASSISTENTE OPERACIONAL", 934.99, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("2", "ASSISTENTE OPERACIONAL", 934.99, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("3", "ASSISTENTE OPERACIONAL", 934.99, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("4", "ASSISTENTE OPERACIONAL", 934.99, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("5", "ASSISTENTE OPERACIONAL", 934.99, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("6", "ASSISTENTE OPERACIONAL", 983.0, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("7", "ASSISTENTE OPERACIONAL", 1035.63, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("8", "ASSISTENTE OPERACIONAL", 1074.56, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("9", "ASSISTENTE OPERACIONAL", 1130.72, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("10", "ASSISTENTE OPERACIONAL", 1183.35, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("11", "ASSISTENTE OPERACIONAL", 1236.0, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("12", "ASSISTENTE OPERACIONAL", 1288.62, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("8", "ENCARREGADO OPERACIONAL", 1074.56, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("9", "ENCARREGADO OPERACIONAL", 1130.72, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("10", "ENCARREGADO OPERACIONAL", 1183.35, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("11", "ENCARREGADO OPERACIONAL", 1236.0, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("12", "ENCARREGADO OPERACIONAL", 1288.62, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("13", "ENCARREGADO OPERACIONAL", 1341.25, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("14", "ENCARREGADO OPERACIONAL", 1393.88, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("5", "ASSISTENTE TÉCNICO", 1035.63, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("7", "ASSISTENTE TÉCNICO", 1035.63, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("8", "ASSISTENTE TÉCNICO", 1074.56, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("9", "ASSISTENTE TÉCNICO", 1130.72, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("10", "ASSISTENTE TÉCNICO", 1183.35, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("11", "ASSISTENTE TÉCNICO", 1236.0, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("12", "ASSISTENTE TÉCNICO", 1288.62, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("13", "ASSISTENTE TÉCNICO", 1341.25, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("14", "ASSISTENTE TÉCNICO", 1393.88, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("15", "ASSISTENTE TÉCNICO", 1446.51, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("16", "ASSISTENTE TÉCNICO", 1499.15, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("17", "ASSISTENTE TÉCNICO", 1551.78, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("18", "ASSISTENTE TÉCNICO", 1604.41, UtilizadorLOG, 2026)
            ' COORDENADOR TÉCNICO and TÉCNICO SUPERIOR list only some step numbers (15, 17, 20,
            ' 22, 23, 24 for the first). A step not named here gets no call from this method.
            UpdateValoresTabelaEscaloes("15", "COORDENADOR TÉCNICO", 1446.51, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("17", "COORDENADOR TÉCNICO", 1551.78, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("20", "COORDENADOR TÉCNICO", 1709.68, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("22", "COORDENADOR TÉCNICO", 1814.94, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("23", "COORDENADOR TÉCNICO", 1867.57, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("24", "COORDENADOR TÉCNICO", 1920.2, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("12", "TÉCNICO SUPERIOR", 1499.15, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("16", "TÉCNICO SUPERIOR", 1499.15, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("20", "TÉCNICO SUPERIOR", 1709.68, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("21", "TÉCNICO SUPERIOR", 1762.31, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("24", "TÉCNICO SUPERIOR", 1920.2, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("26", "TÉCNICO SUPERIOR", 2028.62, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("28", "TÉCNICO SUPERIOR", 2137.05, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("30", "TÉCNICO SUPERIOR", 2245.48, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("32", "TÉCNICO SUPERIOR", 2353.9, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("34", "TÉCNICO SUPERIOR", 2462.31, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("36", "TÉCNICO SUPERIOR", 2570.73, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("38", "TÉCNICO SUPERIOR", 2679.17, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("40", "TÉCNICO SUPERIOR", 2790.67, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("42", "TÉCNICO SUPERIOR", 2904.18, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("43", "TÉCNICO SUPERIOR", 2961.89, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("46", "TÉCNICO SUPERIOR", 3134.97, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("49", "TÉCNICO SUPERIOR", 3308.07, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("50", "TÉCNICO SUPERIOR", 3365.77, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("52", "TÉCNICO SUPERIOR", 3481.16, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("54", "TÉCNICO SUPERIOR", 3596.57, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("55", "TÉCNICO SUPERIOR", 3654.25, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("58", "TÉCNICO SUPERIOR", 3827.36, UtilizadorLOG, 2026)
            ' The substitution variant is a separate career name with the same seven amounts as
            ' CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR, so both blocks have to be edited together to
            ' stay equal.
            UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1516.7, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1586.87, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1692.13, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1850.03, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1902.65, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1974.41, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 2100.92, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1516.7, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1586.87, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1692.13, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1850.03, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1902.65, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1974.41, UtilizadorLOG, 2026)
            UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 2100.92, UtilizadorLOG, 2026)

        End Sub


        'SALARIO MINIMO | PESSOAL (REMUNERACAO TRANSITORIA) | TABELA DE VENCIMENTOS (ESCALOES)
        Private Sub UpdateSalarioMinimo(ValorAntigo As Double, ValorNovo As Double, UtilizadorLOG As String, Ano As Integer)

            'PESSOAL
            Dim SQL As String = "SELECT PK_Pessoal, RemuneracaoTransitoria FROM Pessoal WHERE (RemuneracaoTransitoria > 0) AND (RemuneracaoTransitoria < @ValorNovo) AND (Activo <> 0) "
            ' Raises transitional pay in Pessoal up to ValorNovo and moves Escaloes amounts from
            ' ValorAntigo to ValorNovo. Before each UPDATE it logs the affected rows, because
            ' afterwards the same WHERE clause no longer finds them. A Pessoal row qualifies only
            ' when RemuneracaoTransitoria is above 0 and below ValorNovo and Activo is non-zero,
            ' so zero pay and pay already at or above the new value are untouched.
            Dim DataT = Q(SubsonicProviderHelpers.Pessoal, SQL, Parameter(Of String)("ValorNovo", Replace(ValorNovo, ",", ".")))
            Dim txtLOG As String = ""
            For Each rw As DataRow In DataT.Rows
                Dim PkPessoal As Integer = rw.Try("PK_Pessoal", 0)
                Dim RemunTransitoria As Double = rw.Try("RemuneracaoTransitoria", 0.0)
                ' All selected rows go into one text entry. For example, rows 12 at 900.5 and 40
                ' at 910 give "PK:12, Remun:900.5;PK:40, Remun:910;", with the Double written in
                ' the current culture. With no rows the string stays empty.
                txtLOG &= "PK:" & PkPessoal & ", Remun:" & RemunTransitoria & ";"
            Next
            ' A D_LOG row is written only when at least one person qualifies. Its TipoLOG reads
            ' "ATUALIZACAO SALARIO MINIMO " plus ValorNovo plus " PESSOAL", AnoEconomico comes
            ' from Ano, and AnexoLOG is null.
            If Trim(txtLOG) <> "" Then
                SQL = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                SQL &= "VALUES (@Ano, @AtualizaSalarioMinimo, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
                X(SubsonicProviderHelpers.Pessoal, SQL, Parameter(Of Integer)("Ano", Ano), New SqlParameter() {Parameter(Of String)("AtualizaSalarioMinimo", "ATUALIZACAO SALARIO MINIMO " & ValorNovo & " PESSOAL"), Parameter(Of String)("Texto", txtLOG), Parameter(Of String)("UtilizadorLOG", UtilizadorLOG)})
            End If

            ' Uses the same WHERE clause as the SELECT above, so the rows just logged are the ones
            ' raised. Had this run first, the raised rows would no longer be below ValorNovo and
            ' nothing would be logged.
            SQL = "UPDATE Pessoal SET RemuneracaoTransitoria = @ValorNovo WHERE (RemuneracaoTransitoria > 0) AND (RemuneracaoTransitoria < @ValorNovo) AND (Activo <> 0)"
            ' Under Option Strict Off, Replace turns the Double into text in the current culture
            ' and then swaps a decimal comma for a point. So 934.99 is sent as "934.99" even where
            ' the culture writes "934,99".
            X(SubsonicProviderHelpers.Pessoal, SQL, Parameter(Of String)("ValorNovo", Replace(ValorNovo, ",", ".")))


            'TABELAS ESCALOES
            txtLOG = ""
            ' Scale rows match only on exact equality with ValorAntigo, so a Vencimento one cent
            ' off is neither logged nor moved. The "PK:" entries built here hold PK_Escaloes keys,
            ' not person keys.
            SQL = "SELECT PK_Escaloes, Vencimento FROM Escaloes WHERE (Vencimento = @ValorAntigo) "
            DataT = Q(SubsonicProviderHelpers.Pessoal, SQL, Parameter(Of String)("ValorAntigo", Replace(ValorAntigo, ",", ".")))
            For Each rw As DataRow In DataT.Rows
                Dim PkPessoal As Integer = rw.Try("PK_Escaloes", 0)
                Dim RemunTransitoria As Double = rw.Try("Vencimento", 0.0)
                txtLOG &= "PK:" & PkPessoal & ", Remun:" & RemunTransitoria & ";"
            Next
            ' Same log layout as the Pessoal part, with TipoLOG ending in " ESCALOES" instead.
            If Trim(txtLOG) <> "" Then
                SQL = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                SQL &= "VALUES (@ano, @AtualizaSalarioMinimo, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
                X(SubsonicProviderHelpers.Pessoal, SQL, Parameter(Of Integer)("ano", Ano), New SqlParameter() {Parameter(Of String)("AtualizaSalarioMinimo", "ATUALIZACAO SALARIO MINIMO " & ValorNovo & " ESCALOES"), Parameter(Of String)("Texto", txtLOG), Parameter(Of String)("UtilizadorLOG", UtilizadorLOG)})
            End If

            ' Must follow the log insert, since once Vencimento holds ValorNovo a SELECT on
            ' ValorAntigo would match nothing. When ValorAntigo equals ValorNovo, the statement
            ' leaves amounts as they were.
            SQL = "UPDATE Escaloes SET Vencimento = @ValorNovo WHERE (Vencimento = @ValorAntigo) "
            X(SubsonicProviderHelpers.Pessoal, SQL,
              Parameter(Of String)("ValorNovo", Replace(ValorNovo, ",", ".")),
              New SqlParameter() {Parameter(Of String)("ValorAntigo", Replace(ValorAntigo, ",", "."))})

        End Sub

    End Class

End Namespace
