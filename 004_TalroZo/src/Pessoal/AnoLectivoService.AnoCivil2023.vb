' Applies the calendar-year 2023 changes to the personnel database in one fixed sequence inside
' AnoLectivoService. First it rebuilds the non-municipal 2023 holiday rows. It then clears
' AtivoParaVencimento on each career-progression row that is linked to a Pessoal row and has the
' flag set. Next it writes salary amounts through the class's UpdateSalarioMinimo,
' UpdateValoresTabelaEscaloes, UpdateValoresTabelaEscaloes_D, UpdateVencimentoBaseDocente,
' UpdatePosRemunTabelaEscaloes, InsertTabelaEscaloes and RemoveEscalao helpers, and rewrites the
' family and disability allowance bands. An AuxiliosService startup task follows, then a second
' pass over mostly the same salary keys with amounts about one percent higher. The method ends by
' setting the meal allowance on each 2023 row of TabelaDadosGeraisVencimentos.
Imports i9.Services
Imports MilaLia.Auxilio.WebApi
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports System.Data
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Security.Roles
Imports ServiceStack.OrmLite
Imports ServiceStack.OrmLite.SqlServer
Imports Faturacao
Imports InovarDal
Imports MilaLia.Avaliacoes
Imports MilaLia.Core.Efetividade
Imports System.Web.Security
Imports MilaLia.Utilizadores
Imports MilaLia.Auxilio

Namespace Pessoal
 Partial Public Class AnoLectivoService

    ''' <summary>
    ''' Takes only the user name to record; the year 2023 is a literal in the SQL text and in each
    ''' helper call. No Try block or transaction is opened here, so an exception from any call stops
    ''' the rest of the sequence while the calls before it have already run.
    ''' </summary>
    Private Sub CheckAtualizacoesNovoAnoCivil_2023(UtilizadorLOG As String)


        ' Clears the 2023 holidays first so the CriaFeriado calls below rebuild the national list.
        ' ISNULL(...,0) = 0 treats a NULL FeriadoMunicipal as 0, so a 2023 row with
        ' FeriadoMunicipal = 1 is kept while one with NULL or 0 is removed.
        Dim qDelFeriados As String = "DELETE FROM " + DALPESSOAL.Tables.TabFeriado + " WHERE (" + DALPESSOAL.TabFeriado.AnoCivilColumn.QualifiedName + " = 2023) AND (ISNULL(" + DALPESSOAL.TabFeriado.FeriadoMunicipalColumn.QualifiedName + ",0) = 0)"
        ' The delete text goes to SQL.X on the Pessoal connection with SQL.EmptyParam, since the
        ' statement has no parameters. Because it is placed before the CriaFeriado calls, the rows
        ' those calls add are not touched by it.
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, qDelFeriados, SQL.EmptyParam)

        ' Each holiday gets the year, its date (the Date property keeps only the day part), its
        ' name, the same fixed flags 1, 1, 1, 0, 1, and the user.
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 1, 1).Date, "Ano Novo", 1, 1, 1, 0, 1, UtilizadorLOG)

        ' Sexta-Feira Santa (7 April) and Páscoa (9 April) are typed in for 2023 rather than
        ' computed, so they are correct only for this year.
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 4, 7).Date, "Sexta-Feira Santa", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 4, 9).Date, "Páscoa", 1, 1, 1, 0, 1, UtilizadorLOG)

        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 4, 25).Date, "Dia da Liberdade", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 5, 1).Date, "Dia do Trabalhador", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 6, 10).Date, "Dia de Portugal", 1, 1, 1, 0, 1, UtilizadorLOG)
        ' 8 June 2023 is sixty days after the 9 April Páscoa entered above, so this date has to
        ' move with Páscoa. It is listed after 10 June even though it falls earlier.
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 6, 8).Date, "Corpo de Deus", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 8, 15).Date, "Nossa Senhora da Assunção", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 10, 5).Date, "Implantação da República", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 11, 1).Date, "Dia de Todos os Santos", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 12, 1).Date, "Restauração da Independência", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 12, 8).Date, "Imaculada Conceição", 1, 1, 1, 0, 1, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CriaFeriado(2023, New Date(2023, 12, 25).Date, "Natal", 1, 1, 1, 0, 1, UtilizadorLOG)

        ' qUpdate is reused for three statements: the selection of progression keys, the per-row
        ' UPDATE inside the loop, and the final selection of 2023 salary rows.
        Dim qUpdate As String

        ' The INNER JOIN keeps only progression rows whose Fk_Pessoal matches a Pessoal row. The
        ' WHERE keeps only those whose AtivoParaVencimento is non-zero, and a NULL flag fails the
        ' <> 0 test, so it is not selected.
        qUpdate = "SELECT " + DALPESSOAL.PessoalProgressaoCarreira.Pk_PessoalProgressaoCarreiraColumn.QualifiedName + " "
        qUpdate += "FROM " + DALPESSOAL.Tables.PessoalProgressaoCarreira + " INNER JOIN "
        qUpdate += DALPESSOAL.Tables.Pessoal + " ON " + DALPESSOAL.PessoalProgressaoCarreira.Fk_PessoalColumn.QualifiedName + " = " + DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName + " "
        qUpdate += "WHERE (" + DALPESSOAL.PessoalProgressaoCarreira.AtivoParaVencimentoColumn.QualifiedName + " <> 0)"

        ' The rows carry the column under its plain name Pk_PessoalProgressaoCarreira, which is
        ' the name the loop reads. dt is reused at the end for a different selection.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, qUpdate, SQL.EmptyParam)

        ' S is declared here but only assigned just before the startup-task call further down.
        Dim S As AuxiliosService

        ' Each selected key gets its own UPDATE; an empty selection leaves the loop body unrun and
        ' no progression row changes.
        For Each dr As DataRow In dt.Rows

            ' Sets AtivoParaVencimento to 0 and stamps ModifiedON with the server clock and
            ' ModifiedBy with the caller. The SET and WHERE use the unqualified Columns names,
            ' while the selection above used QualifiedName.
            qUpdate = "UPDATE " + DALPESSOAL.Tables.PessoalProgressaoCarreira + " SET "
            qUpdate += DALPESSOAL.PessoalProgressaoCarreira.Columns.AtivoParaVencimento + " = 0, "
            qUpdate += "ModifiedON = GETDATE(), ModifiedBy = @UtilizadorLOG "
            qUpdate += "WHERE (" + DALPESSOAL.PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira + " = @PkPessoalProgressaoCarreira) "

            ' The user and the key travel as named parameters, not as text spliced into the
            ' statement; 0 is the default given to dr.Try for the key.
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, qUpdate,
                  SQL.Parameter("UtilizadorLOG", UtilizadorLOG),
                  SQL.Parameter("PkPessoalProgressaoCarreira", dr.Try(Of Integer)("Pk_PessoalProgressaoCarreira", 0)))

        Next


        ' Passes 705 and 761.58. The second UpdateSalarioMinimo call further down passes 761.58
        ' and 769.2, so its first amount is this call's second amount (761.58 × 1.01 = 769.1958,
        ' which rounds to 769.20).
        Call UpdateSalarioMinimo(705, 761.58, UtilizadorLOG, 2023)

        ' CARREIRA DOS DESTACADOS

        Call UpdateValoresTabelaEscaloes_D(167, -10, 1589.01, UtilizadorLOG, 2023)
        ' These calls give UpdateValoresTabelaEscaloes_D eleven first arguments (167 to 370, with
        ' 223 placed after 272) and the second argument -10. The same eleven pairs of first
        ' argument and amount repeat with -1 and -2 below, and they also feed
        ' UpdateVencimentoBaseDocente, e.g. 167 with 1589.01 in all four lists.
        Call UpdateValoresTabelaEscaloes_D(188, -10, 1782.27, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(205, -10, 1938.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(218, -10, 2058.36, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(235, -10, 2214.81, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(245, -10, 2306.83, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(272, -10, 2555.32, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(223, -10, 2104.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(299, -10, 2806.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(340, -10, 3191.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(370, -10, 3473.19, UtilizadorLOG, 2023)

        ' Same eleven first arguments and amounts as the -10 block, now with -1. Changing one
        ' amount means repeating the change in all three blocks and in the docente list to keep
        ' them equal.
        Call UpdateValoresTabelaEscaloes_D(167, -1, 1589.01, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(188, -1, 1782.27, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(205, -1, 1938.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(218, -1, 2058.36, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(235, -1, 2214.81, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(245, -1, 2306.83, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(272, -1, 2555.32, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(223, -1, 2104.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(299, -1, 2806.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(340, -1, 3191.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(370, -1, 3473.19, UtilizadorLOG, 2023)

        ' The -2 block completes the set; the three blocks differ only in the second argument.
        Call UpdateValoresTabelaEscaloes_D(167, -2, 1589.01, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(188, -2, 1782.27, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(205, -2, 1938.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(218, -2, 2058.36, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(235, -2, 2214.81, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(245, -2, 2306.83, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(272, -2, 2555.32, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(223, -2, 2104.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(299, -2, 2806.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(340, -2, 3191.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(370, -2, 3473.19, UtilizadorLOG, 2023)

        ' CARREIRA DOS DOCENTES

        Call UpdateVencimentoBaseDocente(167, 1589.01, UtilizadorLOG, 2023)
        ' UpdateVencimentoBaseDocente gets fifteen first arguments: the eleven used with
        ' UpdateValoresTabelaEscaloes_D plus 151, 126, 112 and 89, which appear only in this list,
        ' e.g. 89 with 871.18.
        Call UpdateVencimentoBaseDocente(151, 1441.76, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(126, 1211.68, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(112, 1082.84, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(89, 871.18, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(188, 1782.27, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(205, 1938.72, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(218, 2058.36, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(235, 2214.81, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(245, 2306.83, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(272, 2555.32, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(223, 2104.37, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(299, 2806.72, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(340, 3191.59, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(370, 3473.19, UtilizadorLOG, 2023)

        'ENCARREGADO OPERACIONAL

        Call UpdateValoresTabelaEscaloes("8", "ENCARREGADO OPERACIONAL", 899.77, UtilizadorLOG, 2023)
        ' Encarregado operacional covers codes 8 to 14. Codes 8 to 12 carry the same amounts as
        ' those codes of Assistente operacional below (8 → 899.77, 12 → 1111.72), and 13 and 14
        ' match Assistente técnico 13 and 14 (1163.82, 1215.93).
        Call UpdateValoresTabelaEscaloes("9", "ENCARREGADO OPERACIONAL", 955.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("10", "ENCARREGADO OPERACIONAL", 1007.49, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("11", "ENCARREGADO OPERACIONAL", 1059.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("12", "ENCARREGADO OPERACIONAL", 1111.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("13", "ENCARREGADO OPERACIONAL", 1163.82, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("14", "ENCARREGADO OPERACIONAL", 1215.93, UtilizadorLOG, 2023)


        'ASSISTENTE OPERACIONAL

        Call UpdateValoresTabelaEscaloes("1", "ASSISTENTE OPERACIONAL", 761.58, UtilizadorLOG, 2023)
        ' Codes 1 to 5 all get 761.58, the second amount of the first UpdateSalarioMinimo call;
        ' the amounts rise from code 6 (809.13) to code 12 (1111.72).
        Call UpdateValoresTabelaEscaloes("2", "ASSISTENTE OPERACIONAL", 761.58, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("3", "ASSISTENTE OPERACIONAL", 761.58, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("4", "ASSISTENTE OPERACIONAL", 761.58, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("5", "ASSISTENTE OPERACIONAL", 761.58, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("6", "ASSISTENTE OPERACIONAL", 809.13, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "ASSISTENTE OPERACIONAL", 861.23, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("8", "ASSISTENTE OPERACIONAL", 899.77, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("9", "ASSISTENTE OPERACIONAL", 955.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("10", "ASSISTENTE OPERACIONAL", 1007.49, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("11", "ASSISTENTE OPERACIONAL", 1059.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("12", "ASSISTENTE OPERACIONAL", 1111.72, UtilizadorLOG, 2023)


        'COORDENADOR TÉCNICO
        Call UpdateValoresTabelaEscaloes("14", "15", "COORDENADOR TÉCNICO", 1268.04, UtilizadorLOG, 2023)
        ' Coordenador técnico is first written through the two-code overload ("14", "15") and then
        ' through the single-code form for "15" with the same 1268.04. Its codes are not
        ' contiguous: 15, 17, 20, 22, 23, 24.
        Call UpdateValoresTabelaEscaloes("15", "COORDENADOR TÉCNICO", 1268.04, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("17", "COORDENADOR TÉCNICO", 1372.27, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("20", "COORDENADOR TÉCNICO", 1528.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("22", "COORDENADOR TÉCNICO", 1632.82, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("23", "COORDENADOR TÉCNICO", 1684.93, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("24", "COORDENADOR TÉCNICO", 1737.04, UtilizadorLOG, 2023)


        'ASSISTENTE TÉCNICO
        Call UpdatePosRemunTabelaEscaloes("6", "ASSISTENTE TÉCNICO", 0)
        ' Each Assistente técnico code from "6" to "17" gets a number equal to the code minus 6,
        ' e.g. "6" → 0 and "17" → 11. These twelve numbers are the first arguments of the twelve
        ' shift calls further down, which move 0 → 1 … 11 → 12 together with "6" → "7" … "17" →
        ' "18".
        Call UpdatePosRemunTabelaEscaloes("7", "ASSISTENTE TÉCNICO", 1)
        Call UpdatePosRemunTabelaEscaloes("8", "ASSISTENTE TÉCNICO", 2)
        Call UpdatePosRemunTabelaEscaloes("9", "ASSISTENTE TÉCNICO", 3)
        Call UpdatePosRemunTabelaEscaloes("10", "ASSISTENTE TÉCNICO", 4)
        Call UpdatePosRemunTabelaEscaloes("11", "ASSISTENTE TÉCNICO", 5)
        Call UpdatePosRemunTabelaEscaloes("12", "ASSISTENTE TÉCNICO", 6)
        Call UpdatePosRemunTabelaEscaloes("13", "ASSISTENTE TÉCNICO", 7)
        Call UpdatePosRemunTabelaEscaloes("14", "ASSISTENTE TÉCNICO", 8)
        Call UpdatePosRemunTabelaEscaloes("15", "ASSISTENTE TÉCNICO", 9)
        Call UpdatePosRemunTabelaEscaloes("16", "ASSISTENTE TÉCNICO", 10)
        Call UpdatePosRemunTabelaEscaloes("17", "ASSISTENTE TÉCNICO", 11)

        ' "6" is written before "5". "5", "6" and "7" all get 861.23, the same amount Assistente
        ' operacional "7" receives above.
        Call UpdateValoresTabelaEscaloes("6", "ASSISTENTE TÉCNICO", 861.23, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("5", "ASSISTENTE TÉCNICO", 861.23, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "ASSISTENTE TÉCNICO", 861.23, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("8", "ASSISTENTE TÉCNICO", 899.77, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("9", "ASSISTENTE TÉCNICO", 955.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("10", "ASSISTENTE TÉCNICO", 1007.49, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("11", "ASSISTENTE TÉCNICO", 1059.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("12", "ASSISTENTE TÉCNICO", 1111.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("13", "ASSISTENTE TÉCNICO", 1163.82, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("14", "ASSISTENTE TÉCNICO", 1215.93, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("15", "ASSISTENTE TÉCNICO", 1268.04, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("16", "ASSISTENTE TÉCNICO", 1320.15, UtilizadorLOG, 2023)
        ' "17" is the highest existing code updated here, at 1372.27. The next step inserts "18"
        ' with 380, 12 and 1424.38, the same 380, 12 and 1424.38 that the shift call turning "17"
        ' into "18" passes below.
        Call UpdateValoresTabelaEscaloes("17", "ASSISTENTE TÉCNICO", 1372.27, UtilizadorLOG, 2023)


        'É preciso introduzir um novo escalão para os Assistente técnico para EFA
        Call InsertTabelaEscaloes("18", "ASSISTENTE TÉCNICO", 380, 12, 1424.38)


        '--'CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR

        Call UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1337.53, UtilizadorLOG, 2023)
        ' Chefe serviços has seven codes, 1 to 7. The (SUBSTITUIÇÃO) career below receives
        ' identical amounts code by code, so the two lists must change together.
        Call UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1407.01, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1511.23, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1667.56, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1719.66, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1789.15, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1910.75, UtilizadorLOG, 2023)

        '--'CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)

        Call UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1337.53, UtilizadorLOG, 2023)
        ' Same seven amounts as the block above, written to the career whose name carries the
        ' (SUBSTITUIÇÃO) suffix.
        Call UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1407.01, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1511.23, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1667.56, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1719.66, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1789.15, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1910.75, UtilizadorLOG, 2023)


        ' TÉCNICO SUPERIOR

        Call UpdateValoresTabelaEscaloes("11", "12", "TÉCNICO SUPERIOR", 1111.72, UtilizadorLOG, 2023)
        ' Técnico superior pairs start every four codes from 11 to 39 (11/12, 15/16 … 39/40) and
        ' every three codes from 42 to 57 (42/43 … 57/58). Each pair uses the two-code overload,
        ' with extra single-code calls only for "12" and "16".
        Call UpdateValoresTabelaEscaloes("12", "TÉCNICO SUPERIOR", 1111.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("15", "16", "TÉCNICO SUPERIOR", 1320.15, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("16", "TÉCNICO SUPERIOR", 1320.15, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("19", "20", "TÉCNICO SUPERIOR", 1528.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("23", "24", "TÉCNICO SUPERIOR", 1737.04, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("27", "28", "TÉCNICO SUPERIOR", 1945.49, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("31", "32", "TÉCNICO SUPERIOR", 2153.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("35", "36", "TÉCNICO SUPERIOR", 2362.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("39", "40", "TÉCNICO SUPERIOR", 2570.82, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("42", "43", "TÉCNICO SUPERIOR", 2728.55, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("45", "46", "TÉCNICO SUPERIOR", 2888.01, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("48", "49", "TÉCNICO SUPERIOR", 3047.47, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("51", "52", "TÉCNICO SUPERIOR", 3206.92, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("54", "55", "TÉCNICO SUPERIOR", 3366.39, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("57", "58", "TÉCNICO SUPERIOR", 3525.85, UtilizadorLOG, 2023)

        ' Removes code "18" of Assistente técnico together with 12, the same code and number
        ' InsertTabelaEscaloes was given above. This happens before any shift call uses "18" as a
        ' target.
        Call RemoveEscalao(12, "18", "ASSISTENTE TÉCNICO", UtilizadorLOG)

        ' The shift runs from the top down: each call's target code is the source code of the call
        ' just before it ("18" ← "17", then "17" ← "16"). A code is therefore used as a target
        ' only after the call that reads it as a source has run. The first two numbers are the
        ' positions set through UpdatePosRemunTabelaEscaloes above.
        Call UpdateValoresTabelaEscaloes(11, 12, "17", "18", "ASSISTENTE TÉCNICO", 380, 1424.38, UtilizadorLOG, 2023)
        ' Each amount equals what the first pass gave the target code. For example, "16" → "17"
        ' carries 1372.27, the value written for "17" above, and "6" → "7" carries 861.23, the
        ' value of "7".
        Call UpdateValoresTabelaEscaloes(10, 11, "16", "17", "ASSISTENTE TÉCNICO", 380, 1372.27, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(9, 10, "15", "16", "ASSISTENTE TÉCNICO", 365, 1320.15, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(8, 9, "14", "15", "ASSISTENTE TÉCNICO", 350, 1268.04, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(7, 8, "13", "14", "ASSISTENTE TÉCNICO", 335, 1215.93, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(6, 7, "12", "13", "ASSISTENTE TÉCNICO", 320, 1163.82, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(5, 6, "11", "12", "ASSISTENTE TÉCNICO", 305, 1111.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(4, 5, "10", "11", "ASSISTENTE TÉCNICO", 290, 1059.59, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(3, 4, "9", "10", "ASSISTENTE TÉCNICO", 275, 1007.49, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(2, 3, "8", "9", "ASSISTENTE TÉCNICO", 260, 955.37, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes(1, 2, "7", "8", "ASSISTENTE TÉCNICO", 244, 899.77, UtilizadorLOG, 2023)
        ' The sequence ends at position 0 and code "6", the pair set by the first
        ' UpdatePosRemunTabelaEscaloes call above.
        Call UpdateValoresTabelaEscaloes(0, 1, "6", "7", "ASSISTENTE TÉCNICO", 230, 861.23, UtilizadorLOG, 2023)

        'Ajustar as taxas do abono de família
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", 2023, 0.0, 3071.67, 161.03, 50.0, 50.0, UtilizadorLOG)
        ' Bands "1" to "5" for 2023 follow each other with a one-cent step: band "1" ends at
        ' 3071.67 and band "2" starts at 3071.68; band "4" ends at 15358.35 and band "5" starts at
        ' 15358.36. Each band then gets three amounts, which drop to zero in the top band.
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", 2023, 3071.68, 6143.34, 132.92, 50.0, 50.0, UtilizadorLOG)
        ' Band "3" is the first whose last two amounts differ (34.86 and 30.09); in band "4" the
        ' last amount is already 0.0.
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", 2023, 6143.35, 10443.68, 104.57, 34.86, 30.09, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", 2023, 10443.69, 15358.35, 62.75, 20.91, 0.0, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", 2023, 15358.36, 999999.99, 0.0, 0.0, 0.0, UtilizadorLOG)
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("6", 2023, 15358.36, 99999999.0, 0.0, 0.0, 0.0, UtilizadorLOG)

        'Ajustar as taxas do abono de deficiência
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2023, 0, 13, 0, 13, "Até aos 14 anos", 67.71, UtilizadorLOG)
        ' These three calls cover age bands 0–13, 14–17 and 18–23 for 2023, each given twice as
        ' the same pair, followed by a label and one amount. The bands meet on whole years, e.g.
        ' 13 ends the first band and 14 starts the second.
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2023, 14, 17, 14, 17, "Dos 14 aos 18 anos", 98.63, UtilizadorLOG)
        ' The last band ends at 23; no band above it is written here.
        Call DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(2023, 18, 23, 18, 23, "Dos 18 aos 24 anos", 132.01, UtilizadorLOG)


        'MISI-79
        S = New AuxiliosService()
        ' Runs between the two salary passes. S is a new AuxiliosService, and the check is keyed
        ' by the literal ATUALIZACAO_ESCOLAS_MISI_2023 and the caller's name. At this point the
        ' salary tables hold only the first-pass writes.
        S.CheckTarefasCorridasArranque("ATUALIZACAO_ESCOLAS_MISI_2023", UtilizadorLOG)


        ' The second pass starts here. Minimum wage moves from 761.58 to 769.2, and the blocks
        ' below repeat the career updates with amounts that match the first pass times 1.01
        ' rounded to cents, e.g. 1589.01 × 1.01 = 1604.9001 → 1604.90 and 1910.75 × 1.01 =
        ' 1929.8575 → 1929.86.
        Call UpdateSalarioMinimo(761.58, 769.2, UtilizadorLOG, 2023)

        ' CARREIRA DOS DESTACADOS

        Call UpdateValoresTabelaEscaloes_D(167, -10, 1604.9, UtilizadorLOG, 2023)
        ' Same eleven first arguments and the same -10, -1 and -2 blocks as the first pass, with
        ' the raised amounts; e.g. 370 goes from 3473.19 to 3507.92 (3473.19 × 1.01 = 3507.9219).
        Call UpdateValoresTabelaEscaloes_D(188, -10, 1800.09, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(205, -10, 1958.11, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(218, -10, 2078.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(235, -10, 2236.96, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(245, -10, 2329.9, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(272, -10, 2580.87, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(223, -10, 2125.41, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(299, -10, 2834.79, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(340, -10, 3223.51, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(370, -10, 3507.92, UtilizadorLOG, 2023)

        ' The -1 block of the second pass; its amounts must stay equal to the -10 and -2 blocks
        ' and to the docente list below.
        Call UpdateValoresTabelaEscaloes_D(167, -1, 1604.9, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(188, -1, 1800.09, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(205, -1, 1958.11, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(218, -1, 2078.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(235, -1, 2236.96, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(245, -1, 2329.9, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(272, -1, 2580.87, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(223, -1, 2125.41, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(299, -1, 2834.79, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(340, -1, 3223.51, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(370, -1, 3507.92, UtilizadorLOG, 2023)

        Call UpdateValoresTabelaEscaloes_D(167, -2, 1604.9, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(188, -2, 1800.09, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(205, -2, 1958.11, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(218, -2, 2078.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(235, -2, 2236.96, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(245, -2, 2329.9, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(272, -2, 2580.87, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(223, -2, 2125.41, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(299, -2, 2834.79, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(340, -2, 3223.51, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes_D(370, -2, 3507.92, UtilizadorLOG, 2023)

        ' CARREIRA DOS DOCENTES

        Call UpdateVencimentoBaseDocente(167, 1604.9, UtilizadorLOG, 2023)
        ' The docente list repeats all fifteen first arguments; 89 becomes 879.89 (871.18 × 1.01 =
        ' 879.8918).
        Call UpdateVencimentoBaseDocente(151, 1456.18, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(126, 1223.8, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(112, 1093.67, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(89, 879.89, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(188, 1800.09, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(205, 1958.11, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(218, 2078.94, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(235, 2236.96, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(245, 2329.9, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(272, 2580.87, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(223, 2125.41, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(299, 2834.79, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(340, 3223.51, UtilizadorLOG, 2023)
        Call UpdateVencimentoBaseDocente(370, 3507.92, UtilizadorLOG, 2023)

        'CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR

        Call UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1350.91, UtilizadorLOG, 2023)
        ' Chefe serviços and its (SUBSTITUIÇÃO) twin again get identical amounts, e.g. code 1:
        ' 1337.53 × 1.01 = 1350.9053 → 1350.91.
        Call UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1421.08, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1526.34, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1684.24, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1736.86, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1807.04, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR", 1929.86, UtilizadorLOG, 2023)

        'CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)

        Call UpdateValoresTabelaEscaloes("1", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1350.91, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("2", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1421.08, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("3", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1526.34, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("4", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1684.24, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("5", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1736.86, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("6", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1807.04, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "CHEFE SERVIÇOS ADMINISTRAÇÃO ESCOLAR (SUBSTITUIÇÃO)", 1929.86, UtilizadorLOG, 2023)

        'ASSISTENTE TÉCNICO

        Call UpdateValoresTabelaEscaloes("5", "ASSISTENTE TÉCNICO", 869.84, UtilizadorLOG, 2023)
        ' This pass runs codes "5" to "18" in ascending order with no position arguments. "18",
        ' the target of the first shift call above, gets 1438.62 (1424.38 × 1.01 = 1438.6238).
        Call UpdateValoresTabelaEscaloes("6", "ASSISTENTE TÉCNICO", 869.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "ASSISTENTE TÉCNICO", 869.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("8", "ASSISTENTE TÉCNICO", 908.77, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("9", "ASSISTENTE TÉCNICO", 964.92, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("10", "ASSISTENTE TÉCNICO", 1017.56, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("11", "ASSISTENTE TÉCNICO", 1070.19, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("12", "ASSISTENTE TÉCNICO", 1122.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("13", "ASSISTENTE TÉCNICO", 1175.46, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("14", "ASSISTENTE TÉCNICO", 1228.09, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("15", "ASSISTENTE TÉCNICO", 1280.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("16", "ASSISTENTE TÉCNICO", 1333.35, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("17", "ASSISTENTE TÉCNICO", 1385.99, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("18", "ASSISTENTE TÉCNICO", 1438.62, UtilizadorLOG, 2023)

        'COORDENADOR TÉCNICO
        Call UpdateValoresTabelaEscaloes("14", "COORDENADOR TÉCNICO", 1280.72, UtilizadorLOG, 2023)
        ' "14" is written through the single-code form here, where the first pass used the
        ' two-code form with "14" and "15".
        Call UpdateValoresTabelaEscaloes("15", "COORDENADOR TÉCNICO", 1280.72, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("17", "COORDENADOR TÉCNICO", 1385.99, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("20", "COORDENADOR TÉCNICO", 1543.88, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("22", "COORDENADOR TÉCNICO", 1649.15, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("23", "COORDENADOR TÉCNICO", 1701.78, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("24", "COORDENADOR TÉCNICO", 1754.41, UtilizadorLOG, 2023)

        'ENCARREGADO OPERACIONAL
        Call UpdateValoresTabelaEscaloes("8", "ENCARREGADO OPERACIONAL", 908.77, UtilizadorLOG, 2023)
        ' Codes 8 to 14 still match Assistente operacional 8–12 and Assistente técnico 13–14 in
        ' this pass, e.g. 908.77 for 8 and 1228.09 for 14.
        Call UpdateValoresTabelaEscaloes("9", "ENCARREGADO OPERACIONAL", 964.92, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("10", "ENCARREGADO OPERACIONAL", 1017.56, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("11", "ENCARREGADO OPERACIONAL", 1070.19, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("12", "ENCARREGADO OPERACIONAL", 1122.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("13", "ENCARREGADO OPERACIONAL", 1175.46, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("14", "ENCARREGADO OPERACIONAL", 1228.09, UtilizadorLOG, 2023)

        'ASSISTENTE OPERACIONAL
        Call UpdateValoresTabelaEscaloes("1", "ASSISTENTE OPERACIONAL", 769.2, UtilizadorLOG, 2023)
        ' Codes 1 to 5 get 769.2, the second amount of the second UpdateSalarioMinimo call, as
        ' they got 761.58 in the first pass.
        Call UpdateValoresTabelaEscaloes("2", "ASSISTENTE OPERACIONAL", 769.2, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("3", "ASSISTENTE OPERACIONAL", 769.2, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("4", "ASSISTENTE OPERACIONAL", 769.2, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("5", "ASSISTENTE OPERACIONAL", 769.2, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("6", "ASSISTENTE OPERACIONAL", 817.22, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("7", "ASSISTENTE OPERACIONAL", 869.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("8", "ASSISTENTE OPERACIONAL", 908.77, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("9", "ASSISTENTE OPERACIONAL", 964.92, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("10", "ASSISTENTE OPERACIONAL", 1017.56, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("11", "ASSISTENTE OPERACIONAL", 1070.19, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("12", "ASSISTENTE OPERACIONAL", 1122.84, UtilizadorLOG, 2023)

        ' TÉCNICO SUPERIOR
        Call UpdateValoresTabelaEscaloes("11", "TÉCNICO SUPERIOR", 1122.84, UtilizadorLOG, 2023)
        ' Each first-pass pair is written here as two single-code calls with the same amount, e.g.
        ' "11" and "12" both get 1122.84 (1111.72 × 1.01 = 1122.8372).
        Call UpdateValoresTabelaEscaloes("12", "TÉCNICO SUPERIOR", 1122.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("15", "TÉCNICO SUPERIOR", 1333.35, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("16", "TÉCNICO SUPERIOR", 1333.35, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("19", "TÉCNICO SUPERIOR", 1543.88, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("20", "TÉCNICO SUPERIOR", 1543.88, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("23", "TÉCNICO SUPERIOR", 1754.41, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("24", "TÉCNICO SUPERIOR", 1754.41, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("27", "TÉCNICO SUPERIOR", 1964.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("28", "TÉCNICO SUPERIOR", 1964.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("31", "TÉCNICO SUPERIOR", 2175.48, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("32", "TÉCNICO SUPERIOR", 2175.48, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("35", "TÉCNICO SUPERIOR", 2385.99, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("36", "TÉCNICO SUPERIOR", 2385.99, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("39", "TÉCNICO SUPERIOR", 2596.53, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("40", "TÉCNICO SUPERIOR", 2596.53, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("42", "TÉCNICO SUPERIOR", 2755.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("43", "TÉCNICO SUPERIOR", 2755.84, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("45", "TÉCNICO SUPERIOR", 2916.89, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("46", "TÉCNICO SUPERIOR", 2916.89, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("48", "TÉCNICO SUPERIOR", 3077.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("49", "TÉCNICO SUPERIOR", 3077.94, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("51", "TÉCNICO SUPERIOR", 3238.99, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("52", "TÉCNICO SUPERIOR", 3238.99, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("54", "TÉCNICO SUPERIOR", 3400.05, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("55", "TÉCNICO SUPERIOR", 3400.05, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("57", "TÉCNICO SUPERIOR", 3561.11, UtilizadorLOG, 2023)
        Call UpdateValoresTabelaEscaloes("58", "TÉCNICO SUPERIOR", 3561.11, UtilizadorLOG, 2023)

        'CORRECAO DE PAGAMENTOS COM ESTE ANO CIVIL
        qUpdate = "SELECT Pk_TabelaDadosGeraisVencimento "
        ' Selects the key of each TabelaDadosGeraisVencimentos row with AnoCivil = 2023, using
        ' literal table and column names rather than DALPESSOAL metadata. An empty result leaves
        ' the loop below with nothing to do.
        qUpdate += "FROM TabelaDadosGeraisVencimentos "
        qUpdate += "WHERE (AnoCivil = 2023)"

        ' dt now holds these keys instead of the progression keys read at the start.
        dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, qUpdate, SQL.EmptyParam)

        For Each dr As DataRow In dt.Rows
            ' Sets SubsidioRefeicao to 6 one key at a time; the amount is a literal in the SQL
            ' text, while the key is a named parameter.
            qUpdate = "UPDATE TabelaDadosGeraisVencimentos SET SubsidioRefeicao = 6 WHERE (Pk_TabelaDadosGeraisVencimento = @PkTabelaDadosGeraisVencimento)"
            ' The key comes from dr.Try with 0 as its default, as in the progression loop.
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, qUpdate,
                  SQL.Parameter("PkTabelaDadosGeraisVencimento", dr.Try(Of Integer)("Pk_TabelaDadosGeraisVencimento", 0))
                  )
        Next

    End Sub


  End Class
End Namespace
