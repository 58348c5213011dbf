Imports InovarDal
Imports InovarDal.DALSASE
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE

Namespace SASE
    Partial Public Class RefeitorioService

#Region "SIGE canteen import (Sige2Service.GetRefeicaoSige2)"

        ' The dishes of the SIGE meals have no DAL record: the table below of the SASE database, created when missing (as ResticoesDisciplinasBlocosService creates its table).
        Private Const TabelaPratosSige As String = "S_RefeicaoPratosSige"
        ''' <summary>
        ''' The flag is shared by every instance in the process, so the create statement reaches the
        ''' database only until it first succeeds. The flag is set only after SQL.X returns, so if
        ''' the create fails, the next call tries again.
        ''' </summary>
        Private Shared TabelaPratosSigeCriada As Boolean

        ''' <summary>
        ''' Each method that touches the dish table calls this before its own statement, so the
        ''' table exists before any delete, insert, update or select on it. The ticket methods don't
        ''' call it, because they use the DAL's RefeicaoSenhasSige table.
        ''' </summary>
        Private Shared Sub CriaTabelaPratosSige()
            If TabelaPratosSigeCriada Then Return
            ' The OBJECT_ID check with type 'U' (user table) creates the table only when no table
            ' of that name exists under dbo. Running it again, from this or another process,
            ' leaves the existing rows as they are. The columns mirror DTORefeitorioPratoSige plus
            ' CreatedOn and CreatedBy, which the insert fills.
            SQL.X(SubsonicProviderHelpers.Sase,
                  "IF OBJECT_ID(N'dbo." & TabelaPratosSige & "', N'U') IS NULL " &
                  "CREATE TABLE dbo." & TabelaPratosSige & " (PK_RefeicaoPratosSige INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                  "FK_RefeicaoDia INT NOT NULL, FK_RegistoExterno NVARCHAR(255) NULL, FK_TipoEmenta INT NOT NULL, FK_TipoEmentaExterno NVARCHAR(50) NULL, " &
                  "NomeTipoEmenta NVARCHAR(255) NULL, FK_TipoRefeicao INT NOT NULL, FK_TipoRefeicaoExterno NVARCHAR(255) NULL, NomeTipoRefeicao NVARCHAR(255) NULL, " &
                  "FK_TipoPrato INT NOT NULL, TipoPrato NVARCHAR(50) NULL, NomeTipoPrato NVARCHAR(255) NULL, DescricaoPrato NVARCHAR(MAX) NULL, " &
                  "CreatedOn DATETIME NULL, CreatedBy NVARCHAR(100) NULL)",
                  SQL.EmptyParam)
            TabelaPratosSigeCriada = True
        End Sub

        ''' <summary>Deletes the SIGE dishes stored for that canteen day (0: those not yet linked to a day).</summary>
        Public Sub DeleteRegistosRefeicaoPratosSige(ByVal PKRefeicaoDia As Integer)
            ' The table must exist first, or on a fresh database the DELETE would fail on a
            ' missing object.
            CriaTabelaPratosSige()
            ' Passing 0 clears the staged dishes that UpdateFKRefeicaoDiaRefeicaoSige has not yet
            ' moved to a day, so an import can start again from empty.
            SQL.X(SubsonicProviderHelpers.Sase, "DELETE FROM dbo." & TabelaPratosSige & " WHERE (FK_RefeicaoDia = @PKRefeicaoDia)",
                  SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
        End Sub

        ''' <summary>Stores a dish of a SIGE meal.</summary>
        Public Sub SaveRegistoRefeicaoPratoSige(ByVal dto As DTORefeitorioPratoSige, ByVal UtilizadorLOG As String)
            CriaTabelaPratosSige()
            ' Null strings of the DTO are stored as empty strings through If(x, ""), so this path
            ' never writes NULL into the text columns. The integer keys are written as given.
            ' CreatedOn comes from the database server's clock through GETDATE(), not from the
            ' application's.
            SQL.X(SubsonicProviderHelpers.Sase,
                  "INSERT INTO dbo." & TabelaPratosSige & " (FK_RefeicaoDia, FK_RegistoExterno, FK_TipoEmenta, FK_TipoEmentaExterno, NomeTipoEmenta, FK_TipoRefeicao, " &
                  "FK_TipoRefeicaoExterno, NomeTipoRefeicao, FK_TipoPrato, TipoPrato, NomeTipoPrato, DescricaoPrato, CreatedOn, CreatedBy) " &
                  "VALUES (@dia, @registo, @ementa, @ementaExt, @nomeEmenta, @refeicao, @refeicaoExt, @nomeRefeicao, @prato, @tipoPrato, @nomePrato, @descricao, GETDATE(), @user)",
                  SQL.Parameter("dia", dto.FK_RefeicaoDia), SQL.Parameter("registo", If(dto.FK_RegistoExterno, "")),
                  SQL.Parameter("ementa", dto.FK_TipoEmenta), SQL.Parameter("ementaExt", If(dto.FK_TipoEmentaExterno, "")),
                  SQL.Parameter("nomeEmenta", If(dto.Nome_TipoEmenta, "")), SQL.Parameter("refeicao", dto.FK_TipoRefeicao),
                  SQL.Parameter("refeicaoExt", If(dto.FK_TipoRefeicaoExterno, "")), SQL.Parameter("nomeRefeicao", If(dto.Nome_TipoRefeicao, "")),
                  SQL.Parameter("prato", dto.FK_TipoPrato), SQL.Parameter("tipoPrato", If(dto.Tipo_Prato, "")),
                  SQL.Parameter("nomePrato", If(dto.Nome_TipoPrato, "")), SQL.Parameter("descricao", If(dto.Descricao_Prato, "")),
                  SQL.Parameter("user", If(UtilizadorLOG, "")))
        End Sub

        ''' <summary>
        ''' The SIGE dishes of that canteen day as the day's dishes, in dish order, without cost or products. The
        ''' dish's number is its dish kind (the import numbers them 1 soup, 2 main course, 3 dessert), and its
        ''' menu's kind of dish is the menu's row for that kind (0 when the menu has none).
        ''' </summary>
        Public Function GetPratosRefeicaoSige(ByVal PKRefeicaoDia As Integer) As List(Of DTORefeitorioPrato)
            CriaTabelaPratosSige()
            Dim lista As New List(Of DTORefeitorioPrato)
            ' For each stored dish, the correlated subquery looks for the TipoEmentaTipoPrato row
            ' whose menu kind and dish kind match the dish's. TOP 1 keeps a single key, and ISNULL
            ' turns "no such row" into 0. For example, a dish with FK_TipoEmenta 4 and
            ' FK_TipoPrato 2 gets the key of the (4, 2) row, or 0. Sorting by the stored key after
            ' the dish kind keeps dishes of the same kind in the order they were inserted.
            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Sase,
                "SELECT P.PK_RefeicaoPratosSige, P.FK_TipoPrato, P.TipoPrato, P.NomeTipoPrato, P.DescricaoPrato, " &
                "ISNULL((SELECT TOP 1 T." & TipoEmentaTipoPrato.Columns.Pk_TipoEmentaTipoPrato & " FROM " & Tables.TipoEmentaTipoPrato & " T " &
                "WHERE T." & TipoEmentaTipoPrato.Columns.Fk_TipoEmenta & " = P.FK_TipoEmenta AND T." & TipoEmentaTipoPrato.Columns.Fk_TipoPrato & " = P.FK_TipoPrato), 0) AS FK_TipoEmentaTipoPrato " &
                "FROM dbo." & TabelaPratosSige & " P WHERE (P.FK_RefeicaoDia = @PKRefeicaoDia) ORDER BY P.FK_TipoPrato, P.PK_RefeicaoPratosSige",
                SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
            For Each r As DataRow In dt.Rows
                ' The dish's key is the staged row's key. Its cost is 0 and its products list is
                ' empty, because the staged table holds neither. r.Try gives 0 or "" for NULL
                ' columns.
                lista.Add(New DTORefeitorioPrato(r.Try("PK_RefeicaoPratosSige", 0), r.Try("FK_TipoEmentaTipoPrato", 0), r.Try("FK_TipoPrato", 0),
                                                 r.Try("TipoPrato", ""), r.Try("NomeTipoPrato", ""), r.Try("DescricaoPrato", ""), 0, New List(Of DTORefeitorioPratoProdutos)))
            Next
            Return lista
        End Function

        ''' <summary>Deletes the SIGE tickets stored for that canteen day (0: those not yet linked to a day).</summary>
        Public Sub DeleteRegistosSenhasSige(ByVal PKRefeicaoDia As Integer)
            ' The table and column names come from the DAL's generated Tables and Columns
            ' constants, so the statement follows the DAL mapping. Passing 0 removes the tickets
            ' still waiting to be linked to a day.
            SQL.X(SubsonicProviderHelpers.Sase, "DELETE FROM " & Tables.RefeicaoSenhasSige & " WHERE (" & RefeicaoSenhasSige.Columns.FK_RefeicaoDia & " = @PKRefeicaoDia)",
                  SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
        End Sub

        ''' <summary>
        ''' The SIGE tickets of that canteen day, one row per kind of user, SIGE tier, level of education and
        ''' ticket price: the meals booked (tickets) and their revenue.
        ''' </summary>
        Public Function GetRefeitorioSenhasSige(ByVal PKRefeicaoDia As Integer, ByVal AnoLetivo As Integer, ByVal Dia As Date, ByVal IDEscolaAgrup As Integer) As List(Of DTORefeitorioSenha)
            ' The tickets are stored per canteen day, so the day's key alone selects them; the year, date and school group narrow nothing more.
            Dim lista As New List(Of DTORefeitorioSenha)
            ' Each stored row is one booked ticket, so COUNT(*) per group is the number of meals
            ' booked. The GROUP BY repeats the same ISNULL expressions as the SELECT, so a NULL
            ' tier, level or price falls into the group of '' or 0. ORDER BY 1, 2, 3, 4 sorts by
            ' the selected columns' positions. For example, three rows of kind "A", tier "B",
            ' level 2 and price 1.46 give one line with Marcadas 3.
            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Sase,
                "SELECT " & RefeicaoSenhasSige.Columns.TipoUtilizador & " AS TipoUtilizador, ISNULL(" & RefeicaoSenhasSige.Columns.EscalaoExterno & ", '') AS Escalao, " &
                "ISNULL(" & RefeicaoSenhasSige.Columns.FK_NivelEnsino & ", 0) AS NivelEnsino, ISNULL(" & RefeicaoSenhasSige.Columns.PrecoSenha & ", 0) AS Preco, COUNT(*) AS Marcadas " &
                "FROM " & Tables.RefeicaoSenhasSige & " WHERE (" & RefeicaoSenhasSige.Columns.FK_RefeicaoDia & " = @PKRefeicaoDia) " &
                "GROUP BY " & RefeicaoSenhasSige.Columns.TipoUtilizador & ", ISNULL(" & RefeicaoSenhasSige.Columns.EscalaoExterno & ", ''), ISNULL(" & RefeicaoSenhasSige.Columns.FK_NivelEnsino & ", 0), ISNULL(" & RefeicaoSenhasSige.Columns.PrecoSenha & ", 0) " &
                "ORDER BY 1, 2, 3, 4",
                SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
            For Each r As DataRow In dt.Rows
                Dim preco As Double = r.Try("Preco", 0.0)
                Dim marcadas As Integer = r.Try("Marcadas", 0)
                ' Revenue is price times tickets, rounded to two decimals: 1.46 × 3 gives 4.38.
                ' The rounding absorbs binary fraction error. Math.Round's default mode rounds an
                ' exact midpoint to the even digit.
                lista.Add(New DTORefeitorioSenha With {.Tipo_Registo = r.Try("TipoUtilizador", ""), .Nome_Escalao = r.Try("Escalao", ""),
                          .FK_NivelEnsino = r.Try("NivelEnsino", 0), .Preco_Senha = preco, .Refeicoes_Marcadas = marcadas,
                          .Receita_Marcadas = Math.Round(preco * marcadas, 2)})
            Next
            Return lista
        End Function

        ''' <summary>
        ''' The fines of that canteen day's SIGE tickets: the pupils' ("A") and the others' count, fine (the
        ''' highest charged) and total. Only those fields of the returned day are set.
        ''' </summary>
        Public Function GetValoresMultasRefeicaoSige(ByVal PKRefeicaoDia As Integer) As DTORefeitorioDia
            ' Only fined tickets (SenhaComMulta = 1) count. The CASE expression maps user kind "A"
            ' (case-insensitive, with NULL read as '') to 1 and every other kind to 0. Grouping by
            ' that same expression returns at most two rows. Preco is the largest single fine and
            ' Valor the sum: pupil fines of 0.30, 0.30 and 0.50 give Numero 3, Preco 0.50 and
            ' Valor 1.10.
            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Sase,
                "SELECT CASE WHEN UPPER(ISNULL(" & RefeicaoSenhasSige.Columns.TipoUtilizador & ", '')) = 'A' THEN 1 ELSE 0 END AS Aluno, COUNT(*) AS Numero, " &
                "MAX(ISNULL(" & RefeicaoSenhasSige.Columns.ValorMulta & ", 0)) AS Preco, SUM(ISNULL(" & RefeicaoSenhasSige.Columns.ValorMulta & ", 0)) AS Valor " &
                "FROM " & Tables.RefeicaoSenhasSige & " WHERE (" & RefeicaoSenhasSige.Columns.FK_RefeicaoDia & " = @PKRefeicaoDia) AND (" & RefeicaoSenhasSige.Columns.SenhaComMulta & " = 1) " &
                "GROUP BY CASE WHEN UPPER(ISNULL(" & RefeicaoSenhasSige.Columns.TipoUtilizador & ", '')) = 'A' THEN 1 ELSE 0 END",
                SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
            ' All six values start at zero. A day with no fined tickets, or with fines for only
            ' one group, still returns zeros for the group that has none.
            Dim nA As Integer = 0, pA As Double = 0, vA As Double = 0, nO As Integer = 0, pO As Double = 0, vO As Double = 0
            For Each r As DataRow In dt.Rows
                ' The query yields at most one row per group, so each branch sets its group's
                ' three values once and nothing is overwritten.
                If r.Try("Aluno", 0) = 1 Then
                    nA = r.Try("Numero", 0) : pA = r.Try("Preco", 0.0) : vA = Math.Round(r.Try("Valor", 0.0), 2)
                Else
                    nO = r.Try("Numero", 0) : pO = r.Try("Preco", 0.0) : vO = Math.Round(r.Try("Valor", 0.0), 2)
                End If
            Next
            ' The constructor takes the pupils' count, fine and total first, then the others' in
            ' the same order. Any change to DTORefeitorioDia's parameter order has to be mirrored
            ' here.
            Return New DTORefeitorioDia(PKRefeicaoDia, "", 0, "", 0, "", 0, 0, 0, 0, 0, nA, pA, vA, nO, pO, vO,
                                        New List(Of DTORefeitorioPrato), New List(Of DTORefeitorioSenha))
        End Function

        ''' <summary>
        ''' The canteen day of that school group, month, date (dd-mm-yyyy), meal kind and menu kind; 0 when there is none.
        ''' </summary>
        Public Function GetPKRefeicaoDia(ByVal IDEscolaAgrup As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Dia As String, ByVal FKTipoRefeicao As Integer, ByVal FKTipoEmenta As Integer) As Integer
            ' The text date is turned into a Date before the query, so it travels as a typed
            ' parameter and not as text to be parsed by the server.
            Dim data As Date = TalroZo.GLOBAL_.UtilService.CDateMinha(Dia)
            ' CONVERT(date, ...) drops any time part of the stored day, so the comparison is on
            ' the calendar date only. The join through Refeicao limits the search to the school
            ' group's month. When several days match, ORDER BY the key with TOP 1 returns the one
            ' with the lowest key.
            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Sase,
                "SELECT TOP 1 D." & RefeicaoDium.Columns.Pk_RefeicaoDia & " FROM " & Tables.RefeicaoDium & " D " &
                "INNER JOIN " & Tables.Refeicao & " R ON D." & RefeicaoDium.Columns.Fk_Refeicao & " = R." & Refeicao.Columns.Pk_Refeicao & " " &
                "WHERE (R." & Refeicao.Columns.Fk_EscolaAgrupamento & " = @escola) AND (R." & Refeicao.Columns.AnoCivil & " = @ano) AND (R." & Refeicao.Columns.Mes & " = @mes) " &
                "AND (CONVERT(date, D." & RefeicaoDium.Columns.DiaRefeicao & ") = @dia) AND (D." & RefeicaoDium.Columns.Fk_TipoRefeicao & " = @tipoRefeicao) " &
                "AND (D." & RefeicaoDium.Columns.Fk_TipoEmenta & " = @tipoEmenta) ORDER BY D." & RefeicaoDium.Columns.Pk_RefeicaoDia,
                SQL.Parameter("escola", IDEscolaAgrup), SQL.Parameter("ano", Ano), SQL.Parameter("mes", Mes), SQL.Parameter("dia", data.Date),
                SQL.Parameter("tipoRefeicao", FKTipoRefeicao), SQL.Parameter("tipoEmenta", FKTipoEmenta))
            ' With no matching day, the result is 0, the same value the staged dishes and tickets
            ' use for "not yet linked". A NULL key also gives 0.
            If dt.Rows.Count = 0 Then Return 0
            Return If(IsDBNull(dt.Rows(0)(0)), 0, CInt(dt.Rows(0)(0)))
        End Function

        ''' <summary>
        ''' Stores the canteen days given (S_RefeicaoDia) in that school group's month (S_Refeicao, created
        ''' with the canteen kind when missing), with their dishes and tickets.
        ''' </summary>
        Public Sub SaveRefeicoes(ByVal IDEscolaAgrup As Integer, ByVal FKTipoCantina As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal ListaRefeicoes As List(Of DTORefeitorioDia), ByVal UtilizadorLOG As String)
            ' The month row is found by school group, calendar year and month. When several exist,
            ' the first row returned is the one reused.
            Dim dtMes As DataTable = DALSASE.DB.Select(Refeicao.Columns.Pk_Refeicao).From(Refeicao.Schema) _
                .Where(Refeicao.Columns.Fk_EscolaAgrupamento).IsEqualTo(IDEscolaAgrup) _
                .And(Refeicao.Columns.AnoCivil).IsEqualTo(Ano) _
                .And(Refeicao.Columns.Mes).IsEqualTo(Mes) _
                .ExecuteDataSet().Tables(0)
            Dim mesRef As Refeicao
            If dtMes.Rows.Count > 0 Then
                mesRef = New Refeicao(CInt(dtMes.Rows(0)(0)))
            Else
                ' No month row exists yet, so a new one is built with the group, year and month.
                ' It is inserted by the Save below.
                mesRef = New Refeicao()
                mesRef.Fk_EscolaAgrupamento = IDEscolaAgrup
                mesRef.AnoCivil = Ano
                mesRef.Mes = Mes
            End If
            ' The canteen kind is written only when it is non-zero. Passing 0 keeps the kind
            ' already stored on an existing month, and leaves a new month without one.
            If FKTipoCantina <> 0 Then mesRef.Fk_TipoCantina = FKTipoCantina
            ' The month is saved before the loop because every day reads mesRef.Pk_Refeicao as its
            ' foreign key.
            mesRef.Save(UtilizadorLOG)

            ' Each DTO inserts a new day row. Nothing looks up an existing day of the same date,
            ' meal kind and menu kind, so saving the same list twice stores those days twice.
            For Each d As DTORefeitorioDia In ListaRefeicoes
                Dim dia As New RefeicaoDium()
                dia.Fk_Refeicao = mesRef.Pk_Refeicao
                ' The date is parsed the same way as in GetPKRefeicaoDia, so that lookup can find
                ' the day saved here.
                dia.DiaRefeicao = TalroZo.GLOBAL_.UtilService.CDateMinha(d.Data_Refeicao)
                dia.Fk_TipoRefeicao = d.FK_TipoRefeicao
                dia.Fk_TipoEmenta = d.FK_TipoEmenta
                dia.NumeroRefeicoes = d.Numero_Refeicoes
                dia.CustoMedio = d.Custo_Medio
                dia.NumeroMultasAlunos = d.Numero_AlunosMulta
                dia.PrecoMultaAlunos = d.Preco_MultaAlunos
                dia.TotalMultasAlunos = d.Valor_MultaAlunos
                dia.NumeroMultasOutros = d.Numero_OutrosMulta
                dia.PrecoMultaOutros = d.Preco_MultaOutros
                dia.TotalMultasOutros = d.Valor_MultaOutros
                ' The day is saved before its dishes and tickets, because both use
                ' dia.Pk_RefeicaoDia as their foreign key.
                dia.Save(UtilizadorLOG)

                ' A null dish list is skipped, and an empty one adds nothing.
                If d.Refeitorio_Pratos IsNot Nothing Then
                    For Each p As DTORefeitorioPrato In d.Refeitorio_Pratos
                        Dim prato As New RefeicaoPrato()
                        prato.Fk_RefeicaoDia = dia.Pk_RefeicaoDia
                        prato.Fk_TipoEmentaTipoPrato = p.FK_TipoEmentaTipoPrato
                        prato.Fk_TipoPrato = p.FK_TipoPrato
                        prato.DescricaoPrato = p.Descricao_Prato
                        prato.CustoTotal = p.Custo_Total
                        prato.Save(UtilizadorLOG)
                    Next
                End If
                ' The tickets go to the summary table through SaveRefeitorioSenhas, not to the
                ' imported ticket table.
                If d.Refeitorio_Senhas IsNot Nothing Then SaveRefeitorioSenhas(dia.Pk_RefeicaoDia, d.Refeitorio_Senhas, UtilizadorLOG)
            Next
        End Sub

        ''' <summary>Links the SIGE dishes and tickets stored before their canteen day existed (day 0) to that day.</summary>
        Public Sub UpdateFKRefeicaoDiaRefeicaoSige(ByVal PKRefeicaoDia As Integer)
            ' With 0, both updates would only set 0 where it is already 0, so they are skipped.
            If PKRefeicaoDia = 0 Then Exit Sub
            CriaTabelaPratosSige()
            ' Every staged dish and ticket still at day 0 moves to this day, whatever import wrote
            ' it. After that, GetPratosRefeicaoSige and GetRefeitorioSenhasSige find them by the
            ' day's key.
            SQL.X(SubsonicProviderHelpers.Sase, "UPDATE dbo." & TabelaPratosSige & " SET FK_RefeicaoDia = @PKRefeicaoDia WHERE (FK_RefeicaoDia = 0)",
                  SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
            SQL.X(SubsonicProviderHelpers.Sase, "UPDATE " & Tables.RefeicaoSenhasSige & " SET " & RefeicaoSenhasSige.Columns.FK_RefeicaoDia & " = @PKRefeicaoDia WHERE (" & RefeicaoSenhasSige.Columns.FK_RefeicaoDia & " = 0)",
                  SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
        End Sub

        ''' <summary>Deletes the ticket summary rows (S_RefeicaoSenha) of that canteen day.</summary>
        Public Sub DeleteRefeicaoSenhas(ByVal PKRefeicaoDia As Integer)
            ' SaveRefeitorioSenhas only inserts. Deleting the day's rows before saving them again
            ' avoids duplicate summary lines.
            SQL.X(SubsonicProviderHelpers.Sase, "DELETE FROM " & Tables.RefeicaoSenha & " WHERE (" & RefeicaoSenha.Columns.Fk_RefeicaoDia & " = @PKRefeicaoDia)",
                  SQL.Parameter("PKRefeicaoDia", PKRefeicaoDia))
        End Sub

        ''' <summary>Stores the ticket summary rows (S_RefeicaoSenha) of that canteen day: kind of user, tier, level and meals booked.</summary>
        Public Sub SaveRefeitorioSenhas(ByVal PKRefeicaoDia As Integer, ByVal LDTO As List(Of DTORefeitorioSenha), ByVal UtilizadorLOG As String)
            ' A null list is ignored. An empty list inserts nothing.
            If LDTO Is Nothing Then Exit Sub
            For Each s As DTORefeitorioSenha In LDTO
                ' One summary row is stored per DTO. Price and revenue are not stored:
                ' GetRefeitorioSenhas works them out again on every read.
                Dim r As New RefeicaoSenha()
                r.Fk_RefeicaoDia = PKRefeicaoDia
                r.TipoRegisto = s.Tipo_Registo
                r.NomeEscalao = s.Nome_Escalao
                r.Fk_NivelEnsino = s.FK_NivelEnsino
                r.RefeicoesMarcadas = s.Refeicoes_Marcadas
                r.Save(UtilizadorLOG)
            Next
        End Sub

#End Region

    End Class
End Namespace
