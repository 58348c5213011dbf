Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared

''' <summary>
''' The stored files, by integer id, in the images database: a summary's attachments, e-mail attachments, the birthday
''' e-mail's picture. The callers keep only the id (Fk_Ficheiro, FK_FileRelation, IdAnexo).
''' </summary>
Public Class FileManagerService

    ' No DALIMAGENS record holds files by id alone; the table FileRelation (after the callers' FK_FileRelation)
    ' is created in the images database when missing, as Utils does for LoginDoAluno.
    Private Const Tabela As String = "dbo.FileRelation"
    Private Shared _tabelaVerificada As Boolean

    Private Shared Sub GaranteTabela()
        If _tabelaVerificada Then Return
        SQL.X(BdItem.Imagens,
              "IF OBJECT_ID(N'" & Tabela & "', N'U') IS NULL " &
              "CREATE TABLE " & Tabela & " (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Nome NVARCHAR(400) NULL, " &
              "Ficheiro VARBINARY(MAX) NULL, Tamanho BIGINT NOT NULL DEFAULT 0, CreatedOn DATETIME NOT NULL DEFAULT GETDATE())",
              SQL.EmptyParam)
        _tabelaVerificada = True
    End Sub

    ''' <summary>Stores a file and returns its id; 0 when there are no bytes to store.</summary>
    Public Shared Function SaveFile(nome As String, conteudo As Byte()) As Integer
        If conteudo Is Nothing OrElse conteudo.Length = 0 Then Return 0
        GaranteTabela()
        Dim dt = SQL.Q(BdItem.Imagens,
                       "INSERT INTO " & Tabela & " (Nome, Ficheiro, Tamanho) VALUES (@nome, @ficheiro, @tamanho); SELECT CAST(SCOPE_IDENTITY() AS INT)",
                       SQL.Parameter("nome", If(nome, "")), New SqlParameter("@ficheiro", SqlDbType.VarBinary, -1) With {.Value = conteudo},
                       SQL.Parameter("tamanho", CLng(conteudo.Length)))
        Return If(dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(0)), CInt(dt.Rows(0)(0)), 0)
    End Function

    ''' <summary>The bytes of the stored file; an error when there is no file with that id.</summary>
    Public Shared Function GetFile(id As Integer) As Byte()
        Dim conteudo = TryGetFile(id)
        If conteudo Is Nothing Then Throw New ArgumentException("There is no stored file with id " & id & ".", NameOf(id))
        Return conteudo
    End Function

    ''' <summary>The bytes of the stored file; Nothing when there is no file with that id.</summary>
    Public Shared Function TryGetFile(id As Integer) As Byte()
        If id <= 0 Then Return Nothing
        GaranteTabela()
        Dim dt = SQL.Q(BdItem.Imagens, "SELECT Ficheiro FROM " & Tabela & " WHERE Id = @id", SQL.Parameter("id", id))
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return Nothing
        Return CType(dt.Rows(0)(0), Byte())
    End Function

    Public Shared Sub DeleteFile(id As Integer)
        DeleteFiles(New List(Of Integer) From {id})
    End Sub

    Public Shared Sub DeleteFiles(ids As IEnumerable(Of Integer))
        Dim lista = If(ids, Enumerable.Empty(Of Integer)()).Where(Function(x) x > 0).Distinct().ToList()
        If lista.Count = 0 Then Return
        GaranteTabela()
        Dim nomes = lista.Select(Function(x, i) "@id" & i).ToList()
        Dim parametros = lista.Select(Function(x, i) SQL.Parameter("id" & i, x)).ToArray()
        SQL.X(BdItem.Imagens, "DELETE FROM " & Tabela & " WHERE Id IN (" & String.Join(", ", nomes) & ")", parametros)
    End Sub

    ''' <summary>How many of the files exist and their total size in KB.</summary>
    Public Shared Function GetTotalCountAndSize(ids As IEnumerable(Of Integer)) As Tuple(Of Integer, Double)
        Dim lista = If(ids, Enumerable.Empty(Of Integer)()).Where(Function(x) x > 0).Distinct().ToList()
        If lista.Count = 0 Then Return Tuple.Create(0, 0.0)
        GaranteTabela()
        Dim nomes = lista.Select(Function(x, i) "@id" & i).ToList()
        Dim parametros = lista.Select(Function(x, i) SQL.Parameter("id" & i, x)).ToArray()
        Dim dt = SQL.Q(BdItem.Imagens, "SELECT COUNT(*), ISNULL(SUM(Tamanho), 0) FROM " & Tabela & " WHERE Id IN (" & String.Join(", ", nomes) & ")", parametros)
        If dt.Rows.Count = 0 Then Return Tuple.Create(0, 0.0)
        Return Tuple.Create(CInt(dt.Rows(0)(0)), CDbl(dt.Rows(0)(1)) / 1024.0)
    End Function

End Class
