' Helpers for SQL Server schema updates that build DDL text by string concatenation and run it on
' the connection string of a named SubSonic provider. The column and constraint methods run their
' statements through ExecuteSQL, which opens a new connection for each call and closes it in
' Finally. The table-creation methods first check that the table is absent, then pass the CREATE
' TABLE text to MilaLia.Core.SQL.X. Because the rename and create steps check existence first,
' running them again leaves the schema unchanged.
Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Fill opens and closes the adapter's connection itself, so no connection stays open
    ''' afterwards; each result set of the query becomes one table in the DataSet.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal connectionString As String, ByVal query As String) As DataSet
        Dim ds As New DataSet
        Dim da As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(query, connectionString)
        da.Fill(ds)
        Return ds
    End Function

    Public Shared Sub ExecuteSQL(ByVal connectionString As String, ByVal query As String)
        Dim Conn As New System.Data.SqlClient.SqlConnection(connectionString)
        Dim Cmd As New System.Data.SqlClient.SqlCommand(query, Conn)
        ' Open sits outside the Try: if it fails there is nothing to close, and once it succeeds
        ' Finally closes the connection even when the statement throws.
        Conn.Open()
        Try
            Cmd.ExecuteNonQuery()
        Finally
            Conn.Close()
        End Try
    End Sub


    Public Shared Sub ExecuteSQL(ByVal connectionString As String, ByVal query As String, ByVal TimeOut As Integer)
        Dim Conn As New System.Data.SqlClient.SqlConnection(connectionString)
        Dim Cmd As New System.Data.SqlClient.SqlCommand(query, Conn)
        Conn.Open()

        ' CommandTimeout is in seconds, and 0 lets the statement run with no time limit.
        Cmd.CommandTimeout = TimeOut

        Try
            Cmd.ExecuteNonQuery()
        Finally
            Conn.Close()
        End Try
    End Sub

    Public Shared Sub AlteraEstruturaCampo(ByVal Campo As String, ByVal Tabela As String, ByVal Tamanho As String, ByVal NomeProvider As String)
        ' Tamanho is the whole new column type, such as VARCHAR(100), placed after the column
        ' name; when the column is absent, nothing runs.
        If Actualizacoes_Funcoes.VerificaExisteCampoTabela(Tabela, Campo, NomeProvider) Then

            Dim aSQL As String = ""
            aSQL = "ALTER TABLE " & Tabela & " ALTER COLUMN " & Campo & "  " & Tamanho & " "
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, aSQL)

        End If
    End Sub

    Public Shared Sub AlteraNomeCampoNaTabela(ByVal tabela As String, ByVal campoAntigo As String, ByVal campoNovo As String, ByVal NomeProvider As String)
        If Actualizacoes_Funcoes.VerificaExisteCampoTabela(tabela, campoAntigo, NomeProvider) = True Then
            ' The rename happens only when the old name exists and the new one does not, so a
            ' second run does nothing; if both exist, the old column is kept.
            If Actualizacoes_Funcoes.VerificaExisteCampoTabela(tabela, campoNovo, NomeProvider) Then Exit Sub
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, "EXEC sp_rename '" & tabela & "." & campoAntigo & "', '" & campoNovo & "', 'COLUMN'")
        End If
    End Sub

    Public Shared Sub RetiraConstraints(ByVal Tabela As String, ByVal nomeConstraint As String, ByVal NomeProvider As String)
        Dim aSQL As String = ""

        Try
            ' Any error from the drop, such as a constraint that is not there, is caught and
            ' discarded, so callers carry on.
            aSQL = "ALTER TABLE " & Tabela & " DROP CONSTRAINT " & nomeConstraint & " "
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, aSQL)

        Catch ex As Exception
            Dim LogError As String = ""
        End Try

    End Sub
    Public Shared Function CriaTabela(ByVal tabela As String, _
                                      ByVal schema As Dictionary(Of String, String), _
                                      ByVal nomeProvider As String, _
                                      Optional ByVal identityName As String = "") As Boolean


        ' Returns False without touching the schema if the table exists; True means the CREATE was
        ' sent.
        If VerificaExisteTabela(tabela, nomeProvider) = True Then
            Return False
        End If
        ' The default key drops the text up to the first underscore: "Tab_Clientes" gives prefix
        ' "Tab_", rest "Clientes", key PK_Clientes; with no underscore the name stays whole, so
        ' "Clientes" also gives PK_Clientes.
        If identityName = "" Then
            Dim nome = Split(tabela, "_")(0) & "_"
            Dim resto = Replace(tabela, nome, "")
            identityName = "PK_" & resto
        End If

        Dim Query As String = "CREATE TABLE [dbo].[" & tabela & "] (" & identityName & " INT IDENTITY PRIMARY KEY"
        ' Each entry becomes one column, with the key as the name and the value as its type and
        ' options, written in enumeration order.
        For Each kv In schema
            Query = Query & ", " & kv.Key & " " & kv.Value
        Next

        Query = Query & ", CreatedOn DATETIME NULL, CreatedBy VARCHAR(250) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(250) NULL, DeletedOn DATETIME NULL, DeletedBy VARCHAR(250) NULL)"
        MilaLia.Core.SQL.X(SubSonic.DataService.GetInstance(nomeProvider).DefaultConnectionString, Query)
        Return True
    End Function
    Public Shared Function CriaTabelaComPk(ByVal tabela As String, _
                                      ByVal primaryKeyField As String, _
                                      ByVal schema As Dictionary(Of String, String), _
                                      ByVal nomeProvider As String) As Boolean

        If VerificaExisteTabela(tabela, nomeProvider) = True Then Return False
        Dim nome = Split(tabela, "_")(0) & "_"

        ' primaryKeyField is written verbatim as the first column, so it holds the full column
        ' definition, type and key clause included.
        Dim Query As String = "CREATE TABLE [dbo].[" & tabela & "] (" & primaryKeyField
        For Each kv In schema
            Query = Query & ", " & kv.Key & " " & kv.Value
        Next

        ' Unlike CriaTabela, the audit text columns are VARCHAR(50) and there are no DeletedOn or
        ' DeletedBy columns.
        Query = Query & ", CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
        MilaLia.Core.SQL.X(SubSonic.DataService.GetInstance(nomeProvider).DefaultConnectionString, Query)
        Return True
    End Function

End Class
