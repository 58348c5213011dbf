' These private routines bring the Escaloes pay-scale table, and the transitional pay of active
' teaching staff, in line with new values. Most share one flow. They select matching Escaloes rows
' through GrupoEscalao and CategoriaProfissional, return early when nothing matches, then handle
' each row with its own statements: first an insert into D_LOG recording old and new values, then
' an update keyed on PK_Escaloes. Reads go through SQL.Q with BdItem.Pessoal and writes through
' SQL.X with the SubSonicHelper connection. Nothing in these methods groups the log insert and the
' update into one transaction.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient
Imports MilaLia.Utilizadores
Imports TalroZo.Pessoal.Faltas
Imports SisoDb.Dynamic

Namespace Pessoal
Partial Public Class AnoLectivoService

#Region "CARREIRA"

#Region "SUB PROCEDURES CARREIRA"

    Private Sub UpdateValoresTabelaEscaloes(Escalao As String, CategoriaProf As String, NovoValor As Double, UtilizadorLOG As String, Ano As Integer)
        Dim QUERY = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        QUERY += "FROM Escaloes INNER JOIN "
        QUERY += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
        QUERY += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        QUERY += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @Escalao) AND (Escaloes.Vencimento <> @NovoValor) "

        Dim resultado As DataTable = Nothing

        ' NovoValor is sent as a string. VB's Replace turns the Double into text using the current
        ' culture, so under a comma-decimal culture 1550,5 becomes "1550.5". SQL Server then
        ' converts that text when comparing it with the numeric Vencimento column.
        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of String)("CategoriaProf", CategoriaProf),
                          SQL.Parameter(Of String)("Escalao", Escalao),
                          SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")))

        ' An empty result just ends the call. The loop below would do nothing anyway, so this
        ' guard only skips the loop setup.
        If resultado.Rows.Count = 0 Then
            Exit Sub
        End If

        For Each item As DataRow In resultado.Rows

            Dim PK As Integer = item.Try(Of Integer)("PK_Escaloes")
            Dim Vencimento As Double = item.Try(Of Double)("Vencimento")

            ' Builds the audit text from the value read by the select, not one re-read at update
            ' time. Example: PK 12 going from 1500,25 to 1550,5 logs "Atualizou PK:12;
            ' Categoria:…; Escalao:…; De:1500.25; Para:1550.5".
            Dim TextoLOG As String = "Atualizou PK:" & PK & "; Categoria:" & CategoriaProf & "; Escalao:" & Escalao & "; De:" & Replace(Vencimento, ",", ".") & "; Para:" & Replace(NovoValor, ",", ".")

            ' The log row is written before the update, so the De value in the log is the value
            ' the select saw. TipoLOG carries the year, for example "ATUALIZACAO TABELA ESCALOES
            ' ND 2024". The _D variant below writes "D" in place of "ND", which lets the two paths
            ' be told apart in D_LOG.
            QUERY = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            QUERY += "VALUES (@ano, @AtualizaTabelaEscaloes, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of Integer)("ano", Ano),
                  SQL.Parameter(Of String)("AtualizaTabelaEscaloes", "ATUALIZACAO TABELA ESCALOES ND " & Ano & ""),
                  SQL.Parameter(Of String)("Texto", TextoLOG),
                  SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG))

            ' This overload changes only Vencimento and leaves ModifiedOn and ModifiedBy as they
            ' were. The eight-argument overload does stamp them.
            QUERY = "UPDATE Escaloes SET Vencimento = @NovoValor WHERE (PK_Escaloes = @PK) "
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")),
                  SQL.Parameter(Of Integer)("PK", PK))

        Next

    End Sub

    Private Sub UpdateValoresTabelaEscaloes(EscalaoAntigo As String, NovoEscalao As String, CategoriaProf As String, NovoValor As Double, UtilizadorLOG As String, Ano As Integer)
        Dim QUERY = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        QUERY += "FROM Escaloes INNER JOIN "
        QUERY += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
        QUERY += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        QUERY += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @EscalaoAntigo) AND (Escaloes.Vencimento <> @NovoValor) "

        Dim resultado As DataTable = Nothing

        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of String)("CategoriaProf", CategoriaProf),
                          SQL.Parameter(Of String)("EscalaoAntigo", EscalaoAntigo),
                          SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")))

        If resultado.Rows.Count = 0 Then
            Exit Sub
        End If

        For Each item As DataRow In resultado.Rows

            Dim PK As Integer = item.Try(Of Integer)("PK_Escaloes")
            Dim Vencimento As Double = item.Try(Of Double)("Vencimento")

            ' The log text names only the old escalao. NovoEscalao does not appear in the audit
            ' entry.
            Dim TextoLOG As String = "Atualizou PK:" & PK & "; Categoria:" & CategoriaProf & "; Escalao:" & EscalaoAntigo & "; De:" & Replace(Vencimento, ",", ".") & "; Para:" & Replace(NovoValor, ",", ".")

            QUERY = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            QUERY += "VALUES (@Ano, @AtualizaTabelaEscaloes, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of Integer)("Ano", Ano),
                  SQL.Parameter(Of String)("AtualizaTabelaEscaloes", "ATUALIZACAO TABELA ESCALOES ND " & Ano & ""),
                  SQL.Parameter(Of String)("Texto", TextoLOG),
                  SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG))

            ' The rename and the new value go in one statement. So after each row's update, no
            ' other row of this selection can still carry the new name with the old pay.
            QUERY = "UPDATE Escaloes SET Escalao = @NovoEscalao, Vencimento = @NovoValor WHERE (PK_Escaloes = @PK) "
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of String)("NovoEscalao", NovoEscalao),
                  SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")),
                  SQL.Parameter(Of Integer)("PK", PK))

        Next

    End Sub

    ''' <summary>
    ''' Adds Indice to both the match and the change. Only rows with category, EscalaoAntigo and
    ''' IndiceAntigo all matching, and with a Vencimento different from NovoValor, receive the new
    ''' escalao, indice and pay.
    ''' </summary>
    Private Sub UpdateValoresTabelaEscaloes(EscalaoAntigo As String, NovoEscalao As String, IndiceAntigo As Integer, NovoIndice As Integer, CategoriaProf As String, NovoValor As Double, UtilizadorLOG As String, Ano As Integer)
        Dim QUERY = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        QUERY += "FROM Escaloes INNER JOIN "
        QUERY += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
        QUERY += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        QUERY += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @EscalaoAntigo) AND (Indice = @IndiceAntigo) AND (Escaloes.Vencimento <> @NovoValor) "

        Dim resultado As DataTable = Nothing

        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of String)("CategoriaProf", CategoriaProf),
                          SQL.Parameter(Of String)("EscalaoAntigo", EscalaoAntigo),
                          SQL.Parameter(Of Integer)("IndiceAntigo", IndiceAntigo),
                          SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")))

        If resultado.Rows.Count = 0 Then
            Exit Sub
        End If

        For Each item As DataRow In resultado.Rows

            Dim PK As Integer = item.Try(Of Integer)("PK_Escaloes")
            Dim Vencimento As Double = item.Try(Of Double)("Vencimento")

            Dim TextoLOG As String = "Atualizou PK:" & PK & "; Categoria:" & CategoriaProf & "; EscalaoI:" & EscalaoAntigo & "; IndiceI:" & IndiceAntigo & "; VencimentoI:" & Replace(Vencimento, ",", ".") & " ## "
            TextoLOG += "EscalaoF:" & NovoEscalao & "; IndiceF:" & NovoIndice & "; VencimentoF:" & Replace(NovoValor, ",", ".")

            QUERY = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            QUERY += "VALUES (@Ano, @AtualizaTabelaEscaloes, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of Integer)("Ano", Ano),
                  SQL.Parameter(Of String)("AtualizaTabelaEscaloes", "ATUALIZACAO TABELA ESCALOES ND " & Ano & ""),
                  SQL.Parameter(Of String)("Texto", TextoLOG),
                  SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG))

            ' This is the only Vencimento update in this document that also stamps ModifiedOn with
            ' the server time and ModifiedBy with the user.
            QUERY = "UPDATE Escaloes SET Escalao = @NovoEscalao, Indice = @NovoIndice, Vencimento = @NovoValor, ModifiedOn = GETDATE(), ModifiedBy = @UtilizadorLOG WHERE (PK_Escaloes = @PK) "
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of String)("NovoEscalao", NovoEscalao),
                  SQL.Parameter(Of Integer)("NovoIndice", NovoIndice),
                  SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")),
                  SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG),
                  SQL.Parameter(Of Integer)("PK", PK))

        Next

    End Sub

    ''' <summary>
    ''' Sets PosicaoRemuneratoria on every row for the category and escalao. Unlike the Vencimento
    ''' updates, nothing filters out rows that already hold the value, and nothing is written to
    ''' D_LOG. The selected Indice, Anos and Vencimento columns are read back but not used.
    ''' </summary>
    Private Sub UpdatePosRemunTabelaEscaloes(Escalao As String, CategoriaProf As String, PosicaoRemu As Integer)
        Dim QUERY = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        QUERY += "FROM Escaloes INNER JOIN "
        QUERY += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
        QUERY += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        QUERY += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @Escalao) "

        Dim resultado As DataTable = Nothing

        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of String)("CategoriaProf", CategoriaProf),
                          SQL.Parameter(Of String)("Escalao", Escalao))

        If resultado.Rows.Count = 0 Then
            Exit Sub
        End If

        For Each item As DataRow In resultado.Rows

            ' Only the key is taken from each row, and each row then gets its own UPDATE.
            Dim PK As Integer = item.Try(Of Integer)("PK_Escaloes")

            QUERY = "UPDATE Escaloes SET PosicaoRemuneratoria = @PosicaoRemu WHERE (PK_Escaloes = @PK) "
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of Integer)("PosicaoRemu", PosicaoRemu),
                  SQL.Parameter(Of Integer)("PK", PK))

        Next

    End Sub

    ''' <summary>
    ''' Same selection and update as the overload above, but also stamps ModifiedOn and ModifiedBy
    ''' with the given user. It still writes no D_LOG entry.
    ''' </summary>
    Private Sub UpdatePosRemunTabelaEscaloes(Escalao As String, CategoriaProf As String, PosicaoRemu As Integer, UtilizadorLOG As String)
        Dim QUERY = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        QUERY += "FROM Escaloes INNER JOIN "
        QUERY += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
        QUERY += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        QUERY += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @Escalao) "

        Dim resultado As DataTable = Nothing

        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of String)("CategoriaProf", CategoriaProf),
                          SQL.Parameter(Of String)("Escalao", Escalao))

        If resultado.Rows.Count = 0 Then
            Exit Sub
        End If

        For Each item As DataRow In resultado.Rows

            Dim PK As Integer = item.Try(Of Integer)("PK_Escaloes")

            QUERY = "UPDATE Escaloes SET PosicaoRemuneratoria = @PosicaoRemu, ModifiedOn = GETDATE(), ModifiedBy = @UtilizadorLOG WHERE (PK_Escaloes = @PK) "
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of Integer)("PosicaoRemu", PosicaoRemu),
                  SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG),
                  SQL.Parameter(Of Integer)("PK", PK))

        Next

    End Sub

    ''' <summary>
    ''' Adds a new scale row only when no row exists yet for this category name, escalao and indice,
    ''' so calling it twice with the same triple inserts once. Anos and Adicional are always 0 on
    ''' the new row, and no audit entry is written.
    ''' </summary>
    Private Sub InsertTabelaEscaloes(Escalao As String, CategoriaProf As String, Indice As Integer, PosicaoRemuneratoria As Integer, NovoValor As Double)
        Dim QUERY = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        QUERY += "FROM Escaloes INNER JOIN "
        QUERY += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
        QUERY += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        QUERY += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @Escalao) AND (Escaloes.Indice = @Indice) "

        Dim resultado As DataTable = Nothing

        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of String)("CategoriaProf", CategoriaProf),
                          SQL.Parameter(Of String)("Escalao", Escalao),
                          SQL.Parameter(Of Integer)("Indice", Indice))

        ' The duplicate guard. Any existing row with the same category, escalao and indice makes
        ' the call a no-op, even if its Vencimento or PosicaoRemuneratoria differ from the
        ' arguments.
        If resultado.Rows.Count <> 0 Then
            Exit Sub
        End If

        ' Finds the group the new row will belong to, searching by category name alone.
        QUERY = "SELECT GrupoEscalao.PK_GrupoEscalao "
        QUERY += "FROM GrupoEscalao INNER JOIN "
        QUERY += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        QUERY += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) "

        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of String)("CategoriaProf", CategoriaProf))

        ' With no group for the category, the method returns without inserting and without any
        ' error. With several groups it takes the first row returned, and this query sets no ORDER
        ' BY, so the chosen group is not pinned down.
        If resultado.Rows.Count > 0 Then
            Dim PKGrupoEscalao As Integer = resultado.Rows(0).Try(Of Integer)("PK_GrupoEscalao")

            QUERY = "INSERT INTO Escaloes (IDGrupoEscalao, Escalao, Indice, Anos, Vencimento, Adicional, PosicaoRemuneratoria) "
            QUERY += "VALUES (@PkGrupoEscalao, @Escalao, @Indice, 0,  @NovoValor, 0, @PosicaoRemuneratoria) "

            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                SQL.Parameter(Of Integer)("PkGrupoEscalao", PKGrupoEscalao),
                SQL.Parameter(Of String)("Escalao", Escalao),
                SQL.Parameter(Of Integer)("Indice", Indice),
                SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")),
                SQL.Parameter(Of Integer)("PosicaoRemuneratoria", PosicaoRemuneratoria))

        End If


    End Sub

    ''' <summary>
    ''' Variant keyed on the numeric category id and on Indice, rather than on the category name and
    ''' escalao. It therefore joins only GrupoEscalao. Like the first overload, it skips rows that
    ''' already hold NovoValor, and it tags its log entries with "D".
    ''' </summary>
    Private Sub UpdateValoresTabelaEscaloes_D(Indice As Integer, IDCategoria As Integer, NovoValor As Double, UtilizadorLOG As String, Ano As Integer)
        Dim QUERY = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        QUERY += "FROM Escaloes INNER JOIN "
        QUERY += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao "
        QUERY += "WHERE (GrupoEscalao.IDCategoria = @IDCategoria) AND (Escaloes.Indice = @Indice) AND (Escaloes.Vencimento <> @NovoValor) "

        Dim resultado As DataTable = Nothing

        resultado = SQL.Q(BdItem.Pessoal, QUERY,
                          SQL.Parameter(Of Integer)("IDCategoria", IDCategoria),
                          SQL.Parameter(Of Integer)("Indice", Indice),
                          SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")))

        If resultado.Rows.Count = 0 Then
            Exit Sub
        End If

        For Each item As DataRow In resultado.Rows

            Dim PK As Integer = item.Try(Of Integer)("PK_Escaloes")
            Dim Vencimento As Double = item.Try(Of Double)("Vencimento")

            ' Example: PK 40, IDCategoria 2, Indice 167, moving from 1200 to 1250,75, logs
            ' "Atualizou PK:40; IDCategoria:2; Indice:167; De:1200; Para:1250.75".
            Dim TextoLOG As String = "Atualizou PK:" & PK & "; IDCategoria:" & IDCategoria & "; Indice:" & Indice & "; De:" & Replace(Vencimento, ",", ".") & "; Para:" & Replace(NovoValor, ",", ".")

            QUERY = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            QUERY += "VALUES (@Ano, @AtualizaTabelaEscaloes, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of Integer)("Ano", Ano),
                  SQL.Parameter(Of String)("AtualizaTabelaEscaloes", "ATUALIZACAO TABELA ESCALOES D " & Ano & ""),
                  SQL.Parameter(Of String)("Texto", TextoLOG),
                  SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG))

            QUERY = "UPDATE Escaloes SET Vencimento = @NovoValor WHERE (PK_Escaloes = @PK) "
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")),
                  SQL.Parameter(Of Integer)("PK", PK))

        Next

    End Sub


    ''' <summary>
    ''' Overwrites RemuneracaoTransitoria for active teaching staff at the given Indice. Only people
    ''' with a positive value are touched. There is no check that the value actually changes, so
    ''' every call logs and updates every matching person, even when they already hold VencBase.
    ''' </summary>
    Private Sub UpdateVencimentoBaseDocente(Indice As Integer, VencBase As Double, UtilizadorLOG As String, Ano As Integer)
        ' Reads through the SubSonicHelper connection rather than BdItem.Pessoal, unlike the other
        ' selects here. The filters Activo <> 0 and Docente = 'S' limit the change to active
        ' teachers.
        Dim QUERY = "SELECT PK_Pessoal, RemuneracaoTransitoria FROM Pessoal WHERE (RemuneracaoTransitoria > 0) AND (Indice = @Indice) AND (Activo <> 0) AND (Docente = 'S') "
        Dim Resultado As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
            SQL.Parameter(Of Integer)("Indice", Indice))

        ' This method has no empty-result guard. With no matching rows the loop simply does not
        ' run.
        For Each item As DataRow In Resultado.Rows

            Dim PK As Integer = item.Try(Of Integer)("PK_Pessoal")
            Dim Remun As Double = item.Try(Of Double)("RemuneracaoTransitoria")

            ' Remun is joined without the comma-to-dot replacement used elsewhere. Under a
            ' comma-decimal culture it is stored as, for example, "PK:7, Remun:1350,5".
            Dim TextoLOG As String = "PK:" & PK & ", Remun:" & Remun & ""

            QUERY = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            QUERY += "VALUES (@Ano, @AtualizaVBContratados, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
            ' TipoLOG carries the indice and the new base value, both in the current culture's
            ' number format. Example: Indice 167 with VencBase 1500,5 gives "ATUALIZACAO VENC BASE
            ' CONTRATADOS 167 - 1500,5 DOCENTES".
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of Integer)("Ano", Ano),
                  SQL.Parameter(Of String)("AtualizaVBContratados", "ATUALIZACAO VENC BASE CONTRATADOS " & Indice & " - " & VencBase & " DOCENTES"),
                  SQL.Parameter(Of String)("Texto", TextoLOG),
                  SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG))

            ' As with Vencimento, the new value is sent as a dot-decimal string for SQL Server to
            ' convert into the RemuneracaoTransitoria column.
            QUERY = "UPDATE Pessoal SET RemuneracaoTransitoria = @VencBase WHERE (PK_Pessoal = @PK)"
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QUERY,
                  SQL.Parameter(Of String)("VencBase", Replace(VencBase, ",", ".")),
                  SQL.Parameter(Of Integer)("PK", PK))

        Next

    End Sub

#End Region

#End Region

End Class
End Namespace
