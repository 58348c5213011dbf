' Maps accommodation rows and their category rows between the OrmLite table models and the
' DL54_Medida and DL54_Categoria domain objects, and writes changes back. Reads select rows first
' and then hand them to BuildAcomodacoes, which fetches all needed categories in one batch and
' pairs them up. Writes stamp ModifiedBy with a string built by BuildBySubSonic from user and ip,
' plus ModifiedOn. Activating an accommodation can also activate its category. Deleting a category
' runs in a transaction that can also remove its accommodations.
Imports InovarDal
Imports MilaLia.Core
Imports ServiceStack.OrmLite

Namespace DL54
Partial Public Class DL54_AcomodacoesService

    ''' <summary>
    ''' Returns the accommodations of the given school year, active or not, each with its category
    ''' attached; the connection opened here is shared with BuildAcomodacoes.
    ''' </summary>
    Public Shared Function Load(anoLetivo As Integer) As List(Of DL54_Medida)

        Dim res As List(Of IdentOrmModel.DL54_Acomodacao)
        Using db = IdentDataConnection.DBFactory.OpenDbConnection()

            res = db.Select(Of IdentOrmModel.DL54_Acomodacao)(Function(x) x.AnoLetivo = anoLetivo)

            Return BuildAcomodacoes(db, res)
        End Using
    End Function

    ''' <summary>
    ''' Filters on Ativa as well as the year, so passing False yields only the inactive
    ''' accommodations.
    ''' </summary>
    Public Shared Function Load(anoLetivo As Integer, ativas As Boolean) As List(Of DL54_Medida)

        Dim res As List(Of IdentOrmModel.DL54_Acomodacao)
        Using db = IdentDataConnection.DBFactory.OpenDbConnection()

            res = db.Select(Of IdentOrmModel.DL54_Acomodacao)(Function(x) x.AnoLetivo = anoLetivo AndAlso x.Ativa = ativas)

            Return BuildAcomodacoes(db, res)
        End Using
    End Function
    Public Shared Function LoadByIds(ids As IEnumerable(Of Integer)) As List(Of DL54_Medida)
        ' A null or empty id list returns an empty list without opening a connection.
        If ids Is Nothing OrElse Not ids.Any() Then Return New List(Of DL54_Medida)
        Dim res As List(Of IdentOrmModel.DL54_Acomodacao)
        Using db = IdentDataConnection.DBFactory.OpenDbConnection()
            res = db.GetByIds(Of IdentOrmModel.DL54_Acomodacao)(ids)
            Return BuildAcomodacoes(db, res)
        End Using
    End Function
    ''' <summary>
    ''' Turns rows into DL54_Medida objects. Categories are fetched once for all distinct
    ''' IdCategoria values, so five rows spread over two categories cost one category query.
    ''' </summary>
    Private Shared Function BuildAcomodacoes(db As IDbConnection, ac As List(Of IdentOrmModel.DL54_Acomodacao)) As List(Of DL54_Medida)
        Dim result As New List(Of DL54_Medida)
        If ac Is Nothing OrElse Not ac.Any() Then Return result
        Dim categs = LoadCategoriasByIds(db, ac.Select(Function(x) x.IdCategoria).Distinct())
        ' ToLookup returns an empty sequence for a missing key instead of throwing, so
        ' FirstOrDefault below yields Nothing for an unknown category.
        Dim categoriaDict = categs.ToLookup(Function(x) x.Id)
        Dim categoria As DL54_Categoria
        Dim m As DL54_Medida
        For Each x In ac
            categoria = categoriaDict(x.IdCategoria).FirstOrDefault()
            ' Rows whose category row was not found are skipped, so the result can be shorter than
            ' the input.
            If categoria Is Nothing Then
                Continue For
            End If
            m = New DL54_Medida(x.Id, x.Descricao, categoria, x.Oficial, x.Ativa, x.Ordem, 0, x.AnoLetivo)
            result.Add(m)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Writes the accommodation's Ativa flag and audit columns. Activating an accommodation whose
    ''' in-memory category is inactive also activates that category, without cascading to the
    ''' category's other accommodations. Deactivating leaves the category untouched.
    ''' </summary>
    Public Shared Sub AtivarDesactivar(acomodacao As DL54_Medida, user As String, ip As String)
        ' The audit string is built once and reused for both updates.
        Dim userChangeDB = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
        Using db As IDbConnection = IdentDataConnection.DBFactory.OpenDbConnection()
            ' UpdateOnly writes only the three listed columns, so the default values in the other
            ' fields of the new instance are not persisted.
            db.UpdateOnly(New IdentOrmModel.DL54_Acomodacao With {.Ativa = acomodacao.Ativa, .ModifiedBy = userChangeDB, .ModifiedOn = Now},
                          Function(x) New With {x.Ativa, x.ModifiedBy, x.ModifiedOn},
                          Function(z) z.Id = acomodacao.Id)
            ' Reads Categoria.Ativa from the object passed in, not from the database, so Categoria
            ' must be set.
            If acomodacao.Ativa AndAlso Not acomodacao.Categoria.Ativa Then
                AtivarDesactivarCategoria(db, acomodacao.Categoria.Id, True, False, userChangeDB)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Sets a category's Ativa flag and audit columns. When replicarNasAcomodacoes is true, the
    ''' same value is written to every accommodation with that IdCategoria, whatever its school
    ''' year.
    ''' </summary>
    Private Shared Sub AtivarDesactivarCategoria(db As IDbConnection, idCategoria As Integer, ativa As Boolean, replicarNasAcomodacoes As Boolean, user As String)
        db.UpdateOnly(New IdentOrmModel.DL54_AcomodacaoCategoria With {.Ativa = ativa, .ModifiedBy = user, .ModifiedOn = Now},
                      Function(x) New With {x.Ativa, x.ModifiedBy, x.ModifiedOn},
                      Function(z) z.Id = idCategoria)
        If replicarNasAcomodacoes Then
            db.UpdateOnly(New IdentOrmModel.DL54_Acomodacao With {.Ativa = ativa, .ModifiedBy = user, .ModifiedOn = Now},
                          Function(x) New With {x.Ativa, x.ModifiedBy, x.ModifiedOn},
                          Function(z) z.IdCategoria = idCategoria)
        End If
    End Sub
    ''' <summary>
    ''' Opens its own connection and uses s.Ativa as the target value.
    ''' </summary>
    Public Shared Sub AtivarDesactivarCategoria(s As DL54_Categoria, replicarNasAcomodacoes As Boolean, user As String, ip As String)
        Using db As IDbConnection = IdentDataConnection.DBFactory.OpenDbConnection()
            AtivarDesactivarCategoria(db, s.Id, s.Ativa, replicarNasAcomodacoes, EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
        End Using
    End Sub
    ''' <summary>
    ''' Copies the domain object into a row and saves it. The Id of the returned row is written back
    ''' into m, so a new accommodation leaves with its stored id, and the same instance is returned.
    ''' </summary>
    Public Shared Function Save(m As DL54_Medida, user As String, ip As String) As DL54_Medida
        Dim medidaBD As New IdentOrmModel.DL54_Acomodacao(m.Id, m.Categoria.Id, m.Descricao, m.Oficial, m.Ativa, m.Ordem, m.AnoLetivo)
        Dim r = IdentDataConnection.Save(medidaBD, EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
        m.Id = r.Id
        Return m
    End Function
    ''' <summary>
    ''' The next position is the value from GetMaxOrdem plus one, so a maximum of 4 gives 5.
    ''' </summary>
    Public Shared Function GetNextOrdem(idCategoria As Integer, ordemCategoria As Integer) As Integer
        Return GetMaxOrdem(idCategoria) + 1
    End Function
    Public Shared Sub Delete(m As DL54_Medida, user As String, ip As String)
        IdentDataConnection.DeleteByIdParam(Of IdentOrmModel.DL54_Acomodacao)(m.Id)
    End Sub
    ''' <summary>
    ''' True when at least one DL54_AcomodacaoAluno row refers to the accommodation.
    ''' </summary>
    Public Shared Function IsEmUso(idAcomodacao As Integer) As Boolean
        Return IdentDataConnection.Any(Of IdentOrmModel.DL54_AcomodacaoAluno)(Function(x) x.IdAcomodacao = idAcomodacao)
    End Function
    ''' <summary>
    ''' Grouping by Id keeps duplicate entries from making ToDictionary throw; the Ordem of the
    ''' first occurrence wins, so entries {3,1} and {3,2} become 3 → 1.
    ''' </summary>
    Public Shared Sub UpdateOrdem(toUpdate As List(Of DL54_Medida), user As String, ip As String)
        ' Se tiver de ter novas preferências para outras propriedades da 'medida'  rever!!!
        Dim updates = toUpdate.GroupBy(Function(x) x.Id).ToDictionary(Function(x) x.Key, Function(z) z.First().Ordem)
        UpdateOrdem(updates, user, ip)
    End Sub
    ''' <summary>
    ''' Issues one UpdateOnly per entry on a single connection, without a transaction, so entries
    ''' already written stay written if a later one throws; the audit string is rebuilt on each
    ''' pass.
    ''' </summary>
    Private Shared Sub UpdateOrdem(idsOrdens As Dictionary(Of Integer, Integer), user As String, ip As String)
        Using db As IDbConnection = IdentDataConnection.DBFactory.OpenDbConnection()
            For Each k As KeyValuePair(Of Integer, Integer) In idsOrdens
                Dim id As Integer = k.Key
                Dim newOrdem As Integer = k.Value
                db.UpdateOnly(New IdentOrmModel.DL54_Acomodacao With {.Ordem = newOrdem, .ModifiedBy = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250), .ModifiedOn = Now},
                              Function(x) New With {x.Ordem, x.ModifiedBy, x.ModifiedOn},
                              Function(z) z.Id = id)
            Next
        End Using
    End Sub

#Region "CATEGORIA"
    ''' <summary>
    ''' Returns all categories of the year, active or not.
    ''' </summary>
    Public Shared Function LoadCategorias(anoLetivo As Integer) As List(Of DL54_Categoria)
        Dim result = IdentDataConnection.Select(Of IdentOrmModel.DL54_AcomodacaoCategoria)(Function(x) x.AnoLetivo = anoLetivo)
        Return ConvertToCategorias(result)
    End Function
    Public Shared Function LoadCategorias(anoLetivo As Integer, ativas As Boolean) As List(Of DL54_Categoria)
        Dim result = IdentDataConnection.Select(Of IdentOrmModel.DL54_AcomodacaoCategoria)(Function(x) x.AnoLetivo = anoLetivo AndAlso x.Ativa = ativas)
        Return ConvertToCategorias(result)
    End Function

    ''' <summary>
    ''' An empty id list short-circuits. Otherwise the query goes through IdentDataConnection, not
    ''' the db passed in.
    ''' </summary>
    Private Shared Function LoadCategoriasByIds(db As IDbConnection, ids As IEnumerable(Of Integer)) As List(Of DL54_Categoria)
        If ids Is Nothing OrElse Not ids.Any() Then Return New List(Of DL54_Categoria)
        Dim result = IdentDataConnection.GetByIDs(Of IdentOrmModel.DL54_AcomodacaoCategoria)(ids)
        Return ConvertToCategorias(result)
    End Function
    Private Shared Function ConvertToCategoria(fromBD As IdentOrmModel.DL54_AcomodacaoCategoria) As DL54_Categoria
        Return New DL54_Categoria(fromBD.Id, fromBD.Descricao, fromBD.Oficial, fromBD.Ativa, fromBD.Ordem, fromBD.AnoLetivo)
    End Function
    ''' <summary>
    ''' Keeps the input order, one category per row.
    ''' </summary>
    Private Shared Function ConvertToCategorias(fromBD As IEnumerable(Of IdentOrmModel.DL54_AcomodacaoCategoria)) As List(Of DL54_Categoria)
        Return fromBD.Select(Function(c) ConvertToCategoria(c)).ToList()
    End Function

    ''' <summary>
    ''' The Id is read back from categABD after Save, so a generated id only appears if Save assigns
    ''' it to that instance.
    ''' </summary>
    Public Shared Function SaveCategoria(s As DL54_Categoria, user As String, ip As String) As DL54_Categoria
        Dim categABD As New IdentOrmModel.DL54_AcomodacaoCategoria(s.Id, s.Descricao, s.Oficial, s.Ativa, s.Ordem, s.AnoLetivo)
        IdentDataConnection.Save(categABD, EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
        s.Id = categABD.Id
        Return s
    End Function

    ''' <summary>
    ''' Same loop as UpdateOrdem for categories, with the audit string built once for all rows.
    ''' </summary>
    Private Shared Sub UpdateOrdemCategorias(idsOrdens As Dictionary(Of Integer, Integer), user As String, ip As String)
        Dim userChangeDB = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
        Using db As IDbConnection = IdentDataConnection.DBFactory.OpenDbConnection()
            For Each k As KeyValuePair(Of Integer, Integer) In idsOrdens
                Dim id As Integer = k.Key
                Dim newOrdem As Integer = k.Value
                db.UpdateOnly(New IdentOrmModel.DL54_AcomodacaoCategoria With {.Ordem = newOrdem, .ModifiedBy = userChangeDB, .ModifiedOn = Now},
                              Function(x) New With {x.Ordem, x.ModifiedBy, x.ModifiedOn},
                              Function(z) z.Id = id)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Deduplicates by Id in the same way as UpdateOrdem, keeping the first Ordem given for each
    ''' category.
    ''' </summary>
    Public Shared Sub UpdateOrdemCategorias(categs As List(Of DL54_Categoria), user As String, ip As String)
        ' Se tiver de ter novas preferências para outras propriedades da 'medida'  rever!!!
        Dim updates = categs.GroupBy(Function(x) x.Id).ToDictionary(Function(x) x.Key, Function(z) z.First().Ordem)
        UpdateOrdemCategorias(updates, user, ip)
    End Sub

    ''' <summary>
    ''' Delegates by Id and returns whether the deletion committed.
    ''' </summary>
    Public Shared Function DeleteCategoria(m As DL54_Categoria, deleteAcomodacoesAssociadas As Boolean, user As String, ip As String) As Boolean
        Return DeleteCategoria(m.Id, deleteAcomodacoesAssociadas)
    End Function

    ''' <summary>
    ''' Deletes the category and, if requested, its accommodations in one transaction. Any exception
    ''' rolls both back and returns False. Without the flag, the accommodations remain and
    ''' BuildAcomodacoes will then skip them because their category is gone.
    ''' </summary>
    Private Shared Function DeleteCategoria(id As Integer, deleteAcomodacoesAssociadas As Boolean) As Boolean
        Using db As IDbConnection = IdentDataConnection.DBFactory.OpenDbConnection()
            Using tr = db.OpenTransaction()
                Try
                    db.DeleteByIdParam(Of IdentOrmModel.DL54_AcomodacaoCategoria)(id)
                    If deleteAcomodacoesAssociadas Then
                        db.Delete(Of IdentOrmModel.DL54_Acomodacao)(Function(x) x.IdCategoria = id)
                    End If
                    tr.Commit()
                    Return True
                Catch
                    tr.Rollback()
                    Return False
                End Try
            End Using
        End Using
    End Function
#End Region

End Class
End Namespace
