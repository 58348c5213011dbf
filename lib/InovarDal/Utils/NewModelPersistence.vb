Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace Utils

    ''' <summary>
    ''' Models kept as JSON under a key in the _NewModelPersistence table of the identification database
    ''' (the store 009's NewModelPersistence also reads and writes).
    ''' </summary>
    Public Class NewModelPersistence
        Private Const Tabela As String = "_NewModelPersistence"
        Private Shared TabelaCriada As Boolean

        Private Shared Sub CriaTabela()
            If TabelaCriada Then Exit Sub
            SQL.X(BdItem.Identificacao, "if not exists (select table_name from information_schema.tables where table_name = '" & Tabela & "') " &
                  "create table dbo." & Tabela & " (Pk_NewModelPersistence varchar(100) primary key, Model text, CreatedOn datetime, ModifiedOn datetime)")
            TabelaCriada = True
        End Sub

        ''' <summary>Stores the model under key, replacing what was there.</summary>
        Public Shared Sub SerializeModel(Of T)(ByVal m As T, key As String)
            CriaTabela()
            Dim json = ServiceStack.StringExtensions.ToJson(m)
            Dim alterados = SQL.X(BdItem.Identificacao, "update " & Tabela & " set Model = @model, ModifiedOn = getdate() where Pk_NewModelPersistence = @key",
                                  SQL.Parameter("model", json), SQL.Parameter("key", key))
            If alterados = 0 Then
                SQL.X(BdItem.Identificacao, "insert into " & Tabela & " (Pk_NewModelPersistence, Model, CreatedOn, ModifiedOn) values (@key, @model, getdate(), getdate())",
                      SQL.Parameter("key", key), SQL.Parameter("model", json))
            End If
        End Sub

        ''' <summary>The model stored under key; Nothing when there is none.</summary>
        Public Shared Function DeSerializeModel(Of T)(ByVal key As String) As T
            CriaTabela()
            Dim dt = SQL.Q(BdItem.Identificacao, "select Model from " & Tabela & " where Pk_NewModelPersistence = @key", SQL.Parameter("key", key))
            If dt.Rows.Count = 0 Then Return Nothing
            Return ServiceStack.StringExtensions.FromJson(Of T)(dt.FirstCell(Of String)(""))
        End Function

        ''' <summary>Every model stored under a key that starts with prefix, by key.</summary>
        Public Shared Function DeSerializeModelsByPrefix(Of T)(ByVal prefix As String) As Dictionary(Of String, T)
            CriaTabela()
            Dim dt = SQL.Q(BdItem.Identificacao, "select Pk_NewModelPersistence, Model from " & Tabela & " where LEFT(Pk_NewModelPersistence, LEN(@prefix)) = @prefix",
                           SQL.Parameter("prefix", prefix))
            Dim result As New Dictionary(Of String, T)
            For Each r As DataRow In dt.Rows
                result(r.Try("Pk_NewModelPersistence", "")) = ServiceStack.StringExtensions.FromJson(Of T)(r.Try("Model", ""))
            Next
            Return result
        End Function
    End Class

    ''' <summary>The data layer's text helpers.</summary>
    Public Class UtilService

        ''' <summary>
        ''' "user ip" for the CreatedBy/ModifiedBy columns: the user part is cut so that user, space and IP
        ''' fit within length (never below zero characters).
        ''' </summary>
        Public Shared Function BuildBySubSonic(user As String, ip As String, Optional length As Integer = 50) As String
            user = If(user, "") : ip = If(ip, "")
            Dim username As String = Left(user, Math.Max(0, length - ip.Length - 2))
            Return String.Format("{0} {1}", username, Left(ip, length))
        End Function
    End Class

End Namespace
