Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports i9.Services.Responses

Namespace GLOBAL_.SumariosRecursos
    Partial Public Class SumariosRecursosService

        ''' <summary>
        ''' The vocational summaries' links: no DAL record holds them, so a table SumarioRecursoLink
        ''' of the professional database with the columns of the identification one (IdentOrmModel),
        ''' created when missing (as ResticoesDisciplinasBlocosService creates its table).
        ''' </summary>
        Private Const TabelaLinksProfissional As String = "SumarioRecursoLink"
        ''' <summary>
        ''' This flag is shared by the whole process and is set only after the CREATE statement
        ''' returns. If that statement throws, the flag stays False and the next call tries again.
        ''' Two concurrent first calls may both run the statement, which the OBJECT_ID guard
        ''' tolerates.
        ''' </summary>
        Private Shared TabelaLinksProfissionalCriada As Boolean

        Private Shared Sub CriaTabelaLinksProfissional()
            If TabelaLinksProfissionalCriada Then Return
            ' The IF OBJECT_ID guard makes the statement a no-op when the table already exists,
            ' even in a new process.
            SQL.X(BdItem.Profissional,
                  "IF OBJECT_ID(N'dbo." & TabelaLinksProfissional & "', N'U') IS NULL " &
                  "CREATE TABLE dbo." & TabelaLinksProfissional & " (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, IdSumario INT NOT NULL, SumarioAulasConjuntas NVARCHAR(100) NULL, " &
                  "TipoSumario INT NOT NULL, App INT NOT NULL, Descricao NVARCHAR(MAX) NULL, IsLusoInfo BIT NOT NULL, Link NVARCHAR(MAX) NULL, Data DATETIME NOT NULL, " &
                  "Origem NVARCHAR(255) NULL, ThumbnailBase64 NVARCHAR(MAX) NULL, CreatedBy NVARCHAR(255) NULL, CreatedOn DATETIME NULL, ModifiedBy NVARCHAR(255) NULL, ModifiedOn DATETIME NULL)",
                  SQL.EmptyParam)
            TabelaLinksProfissionalCriada = True
        End Sub

        ''' <summary>
        ''' The resources of the summaries (by id) or of the joint lessons (by key): their attached
        ''' files (SumariosAnexosService.GetAnexosBulk) and then their links of that summary type
        ''' and application, the vocational ones from their own table.
        ''' </summary>
        Public Shared Function GetRecursosSumarios(appItem As AppItem, tipoSumario As TipoSumarioEnum, idsSumario As List(Of Integer), keysAulasConjuntas As List(Of String)) As List(Of SumarioRecurso)
            ' Attachments form the start of the list, and links are appended after them.
            Dim result As List(Of SumarioRecurso) = SumariosAnexosService.GetAnexosBulk(appItem, idsSumario, keysAulasConjuntas, tipoSumario)

            ' Null lists count as empty, blank keys are dropped and duplicates removed, so each
            ' value gets exactly one parameter.
            Dim ids = If(idsSumario, New List(Of Integer)).Distinct().ToList()
            Dim keys = If(keysAulasConjuntas, New List(Of String)).Where(Function(k) Not String.IsNullOrWhiteSpace(k)).Distinct().ToList()
            ' With nothing to match, the attachments alone are returned. This also avoids building
            ' an empty "()" OR group, which would be invalid SQL.
            If Not ids.Any() AndAlso Not keys.Any() Then Return result

            Dim profissional As Boolean = IsProfissional(CInt(appItem))
            ' The table is created only for the vocational database; the other applications read a
            ' table of the same name in the identification database.
            If profissional Then CriaTabelaLinksProfissional()

            Dim conds As New List(Of String)
            Dim ps As New List(Of System.Data.SqlClient.SqlParameter) From {SQL.Parameter("tipo", CInt(tipoSumario)), SQL.Parameter("app", CInt(appItem))}
            If ids.Any() Then
                ' Every id gets its own parameter. For example, ids {5, 9} give "IdSumario IN
                ' (@s0,@s1)" and key "a" gives "SumarioAulasConjuntas IN (@k0)".
                conds.Add("IdSumario IN (" & String.Join(",", ids.Select(Function(id, i) "@s" & i)) & ")")
                ps.AddRange(ids.Select(Function(id, i) SQL.Parameter("s" & i, id)))
            End If
            If keys.Any() Then
                Dim nomes As New List(Of String)
                For i As Integer = 0 To keys.Count - 1
                    nomes.Add("@k" & i)
                    ps.Add(SQL.Parameter("k" & i, keys(i)))
                Next
                conds.Add("SumarioAulasConjuntas IN (" & String.Join(",", nomes) & ")")
            End If

            ' The id and key conditions are ORed inside parentheses, so the TipoSumario and App
            ' filters still apply to both.
            Dim dt As DataTable = SQL.Q(If(profissional, BdItem.Profissional, BdItem.Ident),
                                        "SELECT * FROM " & TabelaLinksProfissional & " WHERE TipoSumario = @tipo AND App = @app AND (" & String.Join(" OR ", conds) & ")", ps.ToArray())
            For Each r As DataRow In dt.Rows
                Dim isLusoInfo As Boolean = r.Try(Of Boolean)("IsLusoInfo", False)
                result.Add(New SumarioRecurso With {
                           .Id = r.Try(Of Integer)("Id", 0),
                           .IdSumario = r.Try(Of Integer)("IdSumario", 0),
                           .TipoSumario = tipoSumario,
                           .App = r.Try(Of Integer)("App", 0),
                           .Descricao = r.Try("Descricao", ""),
                           .Link = r.Try("Link", ""),
                           .Data = r.Try(Of Date)("Data", Date.MinValue),
                           .Origem = r.Try(Of Integer)("Origem", 0),
                           .ThumbnailBase64 = r.Try("ThumbnailBase64", ""),
                           .TipoRecurso = If(isLusoInfo, 2, 1),
                           .IdAulasConjuntas = r.Try("SumarioAulasConjuntas", "")})
            Next
            Return result
        End Function

        ''' <summary>
        ''' Saves a vocational summary's link (a new row when its Id is 0) with the fields Save
        ''' writes for the others.
        ''' </summary>
        Private Shared Function SaveLinkProfissional(model As SumarioRecurso, updatedBy As String) As Result(Of Integer)
            ' The table may not exist yet when a link is saved before any read, so creation is
            ' ensured here too.
            CriaTabelaLinksProfissional()
            Dim isLusoInfo As Boolean = model.TipoRecurso = 2
            Dim ps As New List(Of System.Data.SqlClient.SqlParameter) From {
                SQL.Parameter("IdSumario", model.IdSumario), SQL.Parameter("Aulas", If(CObj(model.IdAulasConjuntas), DBNull.Value)),
                SQL.Parameter("TipoSumario", CInt(model.TipoSumario)), SQL.Parameter("App", model.App), SQL.Parameter("Descricao", If(CObj(model.Descricao), DBNull.Value)),
                SQL.Parameter("IsLusoInfo", isLusoInfo), SQL.Parameter("Link", If(isLusoInfo OrElse model.Link Is Nothing, CObj(DBNull.Value), model.Link)),
                SQL.Parameter("Data", If(model.Data = Nothing, Date.Now, model.Data)), SQL.Parameter("Origem", CStr(model.Origem)),
                SQL.Parameter("Thumb", If(CObj(model.ThumbnailBase64), DBNull.Value)), SQL.Parameter("By", updatedBy), SQL.Parameter("Id", model.Id)}

            If model.Id = 0 Then
                ' SCOPE_IDENTITY in the same batch returns the new row's Id, which becomes the
                ' result.
                Dim id As Integer = SQL.S(Of Integer)(BdItem.Profissional,
                    "INSERT INTO " & TabelaLinksProfissional & " (IdSumario, SumarioAulasConjuntas, TipoSumario, App, Descricao, IsLusoInfo, Link, Data, Origem, ThumbnailBase64, CreatedBy, CreatedOn) " &
                    "VALUES (@IdSumario, @Aulas, @TipoSumario, @App, @Descricao, @IsLusoInfo, @Link, @Data, @Origem, @Thumb, @By, GETDATE()); SELECT CAST(SCOPE_IDENTITY() AS INT)", ps.ToArray())
                Return Result(Of Integer).FromOk(id)
            End If

            ' An update sets only the Modified columns, so CreatedBy and CreatedOn keep their
            ' insert values.
            Dim n As Integer = SQL.X(BdItem.Profissional,
                "UPDATE " & TabelaLinksProfissional & " SET IdSumario = @IdSumario, SumarioAulasConjuntas = @Aulas, TipoSumario = @TipoSumario, App = @App, Descricao = @Descricao, IsLusoInfo = @IsLusoInfo, " &
                "Link = @Link, Data = @Data, Origem = @Origem, ThumbnailBase64 = @Thumb, ModifiedBy = @By, ModifiedOn = GETDATE() WHERE Id = @Id", ps.ToArray())
            ' No affected row means no link has that Id; an error is returned and nothing is
            ' inserted.
            If n = 0 Then Return Result(Of Integer).FromError("Registo não encontrado.")
            Return Result(Of Integer).FromOk(model.Id)
        End Function

    End Class
End Namespace
