Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports SubSonic

''' <summary>
''' The data files of the upgrade (DAL/Dados/*.csv, embedded in the assembly as BriteRix.Dados.name):
''' the rows of the steps whose data no code holds (the module catalogue, the course scripts, the
''' ministry's lists). Each file is UTF-8 text, one row a line, values separated by ';', its first
''' line the names of the columns the step inserts; a file with only that line gives no rows and
''' its step then does nothing.
''' </summary>
Public NotInheritable Class DadosActualizacao

    Public Const Separador As Char = ";"c

    Private Shared ReadOnly NomeValido As New Regex("^[A-Za-z_][A-Za-z0-9_]*$")

    Private Sub New()
    End Sub

    ''' <summary>The rows of the data file of that name (e.g. "EscolasPrivadoMISI.csv"), every value a String.</summary>
    Public Shared Function Le(ByVal Ficheiro As String) As DataTable
        Dim nome As String = "BriteRix.Dados." & Ficheiro
        Using s As Stream = GetType(DadosActualizacao).Assembly.GetManifestResourceStream(nome)
            If s Is Nothing Then Throw New FileNotFoundException("The upgrade's data file is not in the assembly: " & nome, Ficheiro)
            Using r As New StreamReader(s, System.Text.Encoding.UTF8)
                Return LeTexto(r.ReadToEnd())
            End Using
        End Using
    End Function

    ''' <summary>A data file's text read into a table: the first line names the columns, each further line is a row.</summary>
    Public Shared Function LeTexto(ByVal Texto As String) As DataTable
        Dim tabela As New DataTable()
        Dim linhas = (Texto & "").Replace(vbCr, "").Split(ControlChars.Lf).Where(Function(l) l.Trim() <> "").ToList()
        If linhas.Count = 0 Then Return tabela
        For Each coluna In linhas(0).Split(Separador)
            Dim nome As String = coluna.Trim()
            If Not NomeValido.IsMatch(nome) Then Throw New InvalidDataException("Not a column name in the data file's header: '" & nome & "'")
            tabela.Columns.Add(nome, GetType(String))
        Next
        For Each linha In linhas.Skip(1)
            Dim valores() As String = linha.Split(Separador)
            If valores.Length <> tabela.Columns.Count Then Throw New InvalidDataException("The row has " & valores.Length & " values for " & tabela.Columns.Count & " columns: " & linha)
            tabela.Rows.Add(valores.Select(Function(v) CObj(v.Trim())).ToArray())
        Next
        Return tabela
    End Function

    ''' <summary>The rows of the file whose Coluna holds Valor (a course's or a check's rows in a file shared by several steps).</summary>
    Public Shared Function Linhas(ByVal Ficheiro As String, ByVal Coluna As String, ByVal Valor As String) As List(Of DataRow)
        Return Le(Ficheiro).Rows.Cast(Of DataRow)().Where(Function(r) String.Equals(CStr(r(Coluna)), Valor, StringComparison.OrdinalIgnoreCase)).ToList()
    End Function

    ''' <summary>
    ''' The INSERT of one row into Tabela, its values as parameters (an empty value is NULL); with a
    ''' Chave column, only when no row holds that key; with Auditoria, CreatedOn/ModifiedOn (the
    ''' server's clock) and CreatedBy/ModifiedBy as the upgrade's other steps fill them.
    ''' </summary>
    Public Shared Function ComandoInsere(ByVal Tabela As String, ByVal Linha As DataRow, Optional ByVal Chave As String = Nothing, Optional ByVal Auditoria As Boolean = False, Optional ByVal Colunas As IEnumerable(Of String) = Nothing) As SqlCommand
        If Not NomeValido.IsMatch(Tabela) Then Throw New ArgumentException("Not a table name: " & Tabela, NameOf(Tabela))
        Dim nomes As List(Of String) = If(Colunas, Linha.Table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName)).ToList()
        Dim cmd As New SqlCommand()
        Dim campos As New List(Of String), valores As New List(Of String)
        For i As Integer = 0 To nomes.Count - 1
            If Not NomeValido.IsMatch(nomes(i)) Then Throw New ArgumentException("Not a column name: " & nomes(i))
            campos.Add("[" & nomes(i) & "]")
            valores.Add("@p" & i)
            Dim v As String = CStr(Linha(nomes(i)))
            cmd.Parameters.AddWithValue("@p" & i, If(String.IsNullOrEmpty(v), CObj(DBNull.Value), v))
        Next
        If Auditoria Then
            campos.AddRange({"CreatedOn", "CreatedBy", "ModifiedOn", "ModifiedBy"})
            valores.AddRange({"GETDATE()", "'INOVAR'", "GETDATE()", "'INOVAR'"})
        End If
        Dim sql As String = "INSERT INTO [" & Tabela & "] (" & String.Join(", ", campos) & ") VALUES (" & String.Join(", ", valores) & ")"
        If Chave IsNot Nothing Then
            Dim k As Integer = nomes.IndexOf(Chave)
            If k < 0 Then Throw New ArgumentException("The key is not a column of the row: " & Chave, NameOf(Chave))
            sql = "IF NOT EXISTS (SELECT 1 FROM [" & Tabela & "] WHERE [" & Chave & "] = @p" & k & ") " & sql
        End If
        cmd.CommandText = sql
        Return cmd
    End Function

    ''' <summary>Inserts the rows into Tabela of the provider's database (see ComandoInsere); the number of rows sent.</summary>
    Public Shared Function Insere(ByVal NomeProvider As String, ByVal Tabela As String, ByVal Linhas As IEnumerable(Of DataRow), Optional ByVal Chave As String = Nothing, Optional ByVal Colunas As IEnumerable(Of String) = Nothing) As Integer
        Dim lista = Linhas.ToList()
        If lista.Count = 0 Then Return 0
        ' audit columns are filled where the table has them, as the CREATE TABLEs of Actualizacao.CriaTabelas give them
        Dim auditoria As Boolean = Actualizacoes_Funcoes.VerificaExisteCampoTabela(Tabela, "CreatedOn", NomeProvider) AndAlso Not lista(0).Table.Columns.Contains("CreatedOn")
        Using conn As New SqlConnection(DataService.GetInstance(NomeProvider).DefaultConnectionString)
            conn.Open()
            For Each linha In lista
                Using cmd = ComandoInsere(Tabela, linha, Chave, auditoria, Colunas)
                    cmd.Connection = conn
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return lista.Count
    End Function

    ''' <summary>Runs one statement with parameters (name, value pairs) on the provider's database; the first cell of its result, if any.</summary>
    Friend Shared Function Executa(ByVal NomeProvider As String, ByVal Sql As String, ByVal ParamArray NomesValores() As Object) As Object
        Using conn As New SqlConnection(DataService.GetInstance(NomeProvider).DefaultConnectionString), cmd As New SqlCommand(Sql, conn)
            For i As Integer = 0 To NomesValores.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(NomesValores(i)), If(NomesValores(i + 1), DBNull.Value))
            Next
            conn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The rows a query with parameters (name, value pairs) returns from the provider's database.</summary>
    Friend Shared Function Consulta(ByVal NomeProvider As String, ByVal Sql As String, ByVal ParamArray NomesValores() As Object) As DataTable
        Using conn As New SqlConnection(DataService.GetInstance(NomeProvider).DefaultConnectionString), cmd As New SqlCommand(Sql, conn)
            For i As Integer = 0 To NomesValores.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(NomesValores(i)), If(NomesValores(i + 1), DBNull.Value))
            Next
            Dim t As New DataTable()
            Using da As New SqlDataAdapter(cmd)
                da.Fill(t)
            End Using
            Return t
        End Using
    End Function

End Class
