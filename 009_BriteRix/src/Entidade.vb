' Reads student identity records from the IdentAluno table, partly through SubSonic's fluent query
' builder and partly through hand-built SQL text. LoadAluno copies one row into private fields,
' and the read-only properties expose those fields, with Existe telling whether the row was found.
' Until LoadAluno runs, the properties return their defaults. The other methods keep no state:
' they look up a key by process number and school, list students whose name matches a LIKE pattern
' (whole or paged), or search several identity columns within one school. Each text or number
' search either returns SQL for the caller to run or runs it on the
' "SubSonicProviderIdentificacao" provider.
Imports SubSonic
Imports BriteRix.DALIDENT
Imports BriteRix.DAL
Imports DB = BriteRix.DALIDENT.DB


''' <summary>
''' Holds one student after LoadAluno and also serves as a query helper, so the list and search
''' methods work on a fresh instance with nothing loaded.
''' </summary>
Public Class Entidade
    Implements IEntidade
    Private _PK_Aluno As Int32
    ''' <summary>
    ''' Starts False and becomes True only inside LoadAluno's row loop, so it marks whether the last
    ''' load matched a row.
    ''' </summary>
    Private _Existe As Boolean = False
    Private _Processo As Int32
    Private _Nome As String
    Private _IDEncarregadoEducacao As Int32
    ''' <summary>
    ''' Kept as the text read from the Nascimento column rather than parsed into a date; it is empty
    ''' when the column is null.
    ''' </summary>
    Private _DataNascimento As String
    ''' <summary>
    ''' Worked out once in LoadAluno against the clock at that moment, so it does not change if the
    ''' object is kept across a birthday.
    ''' </summary>
    Private _Idade As Int32
    Private _Pai As String
    Private _Mae As String
    Private _N_Benef As String
    Private _Cedula As String
    Private _Passaporte As String
    Private _NIB As String
    ''' <summary>
    ''' The four integer identifiers are set to 0 when their column is null, so callers see 0 as "no
    ''' value".
    ''' </summary>
    Private _BI As Int32
    Private _NFiscal As Int32
    Private _NFiscalPai As Int32
    Private _NFiscalMae As Int32
    ''' <summary>
    ''' The only field that also has a public setter, through Numero_Arquivo.
    ''' </summary>
    Private _Numero_Arquivo As String

    ''' <summary>
    ''' Returns the raw birth-date text from the last load, or "" when the column was null.
    ''' </summary>
    Public ReadOnly Property DataNascimento() As String Implements IEntidade.DataNascimento
        Get
            Return _DataNascimento
        End Get
    End Property

    Public ReadOnly Property Existe() As Boolean Implements IEntidade.Existe
        Get
            Return _Existe
        End Get
    End Property

    ''' <summary>
    ''' Selects only the key of rows matching both the process number and the school, and returns
    ''' the first row's first column, or 0 when nothing matches. The query sets no order, so if
    ''' several rows match, which key comes back is not fixed.
    ''' </summary>
    Public Function DaPKAlunoPeloProcesso(ByVal NumeroProcesso As Int32, ByVal IDEscola As Int32) As Int32
        Dim ds As DataSet = DB.Select(IdentAluno.Columns.Pk_IdentAluno).From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(NumeroProcesso).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()
        ' The row count is an integer used as a condition, so any count other than zero counts as
        ' True.
        If ds.Tables(0).Rows.Count Then
            Return CInt(ds.Tables(0).Rows(0)(0))
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Fills every private field from the row whose primary key equals PK_Aluno, turning DBNull
    ''' into "" for text and 0 for numbers.
    ''' </summary>
    Public Sub LoadAluno(ByVal PK_Aluno As Integer) Implements IEntidade.LoadAluno
        ' Reset before querying so a key with no row leaves Existe False. Every other field keeps
        ' the values from any earlier load, so callers should check Existe before reading them.
        _Existe = False
        Dim ds As DataSet = DB.Select(IdentAluno.Columns.Pk_IdentAluno, _
                            IdentAluno.Columns.NumeroProcesso, _
                            IdentAluno.Columns.Nome, _
                            IdentAluno.Columns.Nascimento, _
                            IdentAluno.Columns.Pai, _
                            IdentAluno.Columns.Mae, _
                            IdentAluno.Columns.N_Benef, _
                            IdentAluno.Columns.Cedula, _
                            IdentAluno.Columns.Passaporte, _
                            IdentAluno.Columns.Nib, _
                            IdentAluno.Columns.Bi, _
                            IdentAluno.Columns.NFiscal, _
                            IdentAluno.Columns.NFiscalMAE, _
                            IdentAluno.Columns.NFiscalPAI, _
                            IdentAluno.Columns.NArquivoMorto _
                            ).From(IdentAluno.Schema) _
        .Where(IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(PK_Aluno) _
        .ExecuteDataSet()
        ' Each returned row overwrites the fields, so if several rows came back, the last row's
        ' values would remain.
        For Each r As DataRow In ds.Tables(0).Rows
            _Existe = True
            ' Columns are read by name, so these strings must match the names the select above
            ' returns; renaming a column in the select without changing these lookups causes a
            ' failure at run time.
            _PK_Aluno = CInt(r.Item("PK_IdentAluno"))
            _Processo = CInt(r.Item("NumeroProcesso"))
            If r.Item("Nome") Is DBNull.Value Then
                _Nome = ""
            Else
                _Nome = r.Item("Nome")
            End If

            If r.Item("Nascimento") Is DBNull.Value Then
                _DataNascimento = ""
                _Idade = 0
            Else
                ' The value is assigned to a String field through implicit conversion, and the
                ' same text is then parsed again for the age.
                _DataNascimento = r.Item("Nascimento")
                Dim U As New DAL.UtilService
                ' Turns the stored text into a date with UtilService.CDateMinha, then gets the age
                ' from UtilService.CalculaIdade using that date and Date.Now.
                _Idade = U.CalculaIdade(UtilService.CDateMinha(CStr(r.Item("Nascimento"))), Date.Now)
            End If

            If r.Item("Pai") Is DBNull.Value Then
                _Pai = ""
            Else
                _Pai = r.Item("Pai")
            End If

            If r.Item("Mae") Is DBNull.Value Then
                _Mae = ""
            Else
                _Mae = r.Item("Mae")
            End If

            If r.Item("N_Benef") Is DBNull.Value Then
                _N_Benef = ""
            Else
                _N_Benef = r.Item("N_Benef")
            End If

            If r.Item("Cedula") Is DBNull.Value Then
                _Cedula = ""
            Else
                _Cedula = r.Item("Cedula")
            End If

            If r.Item("Passaporte") Is DBNull.Value Then
                _Passaporte = ""
            Else
                _Passaporte = r.Item("Passaporte")
            End If

            If r.Item("NIB") Is DBNull.Value Then
                _NIB = ""
            Else
                _NIB = r.Item("NIB")
            End If

            ' BI and the three fiscal numbers are converted with CInt, so a non-null value that
            ' cannot become an Int32 throws rather than becoming 0.
            If r.Item("BI") Is DBNull.Value Then
                _BI = 0
            Else
                _BI = CInt(r.Item("BI"))
            End If

            If r.Item("NFiscal") Is DBNull.Value Then
                _NFiscal = 0
            Else
                _NFiscal = CInt(r.Item("NFiscal"))
            End If

            If r.Item("NFiscalPai") Is DBNull.Value Then
                _NFiscalPai = 0
            Else
                _NFiscalPai = CInt(r.Item("NFiscalPai"))
            End If

            If r.Item("NFiscalMae") Is DBNull.Value Then
                _NFiscalMae = 0
            Else
                _NFiscalMae = CInt(r.Item("NFiscalMae"))
            End If

            ' Loads the archive number from the NArquivoMorto column into Numero_Arquivo.
            If r.Item("NArquivoMorto") Is DBNull.Value Then
                _Numero_Arquivo = 0
            Else
                _Numero_Arquivo = r.Item("NArquivoMorto")
            End If

        Next
    End Sub

    ''' <summary>
    ''' The argument goes to LIKE unchanged, so the caller supplies the wildcards: "A%" returns the
    ''' key of every student whose name starts with A. There is no school filter, and no match gives
    ''' an empty list.
    ''' </summary>
    Public Function DaListaPKAlunosFiltroNome(ByVal Letra As String) As List(Of Int32)
        Dim l As New List(Of Int32)
        Dim ds As DataSet = DB.Select(IdentAluno.Columns.Pk_IdentAluno _
                                    ).From(IdentAluno.Schema) _
        .Where(IdentAluno.Columns.Nome).Like(Letra) _
        .ExecuteDataSet()
        For Each r As DataRow In ds.Tables(0).Rows
            l.Add(CInt(r.Item("Pk_IdentAluno")))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Grouping on all three columns returns one row for each distinct key, process and name
    ''' combination, with no aggregate computed. The aliases PK_Aluno, Processo and Nome become the
    ''' DataSet column names callers read.
    ''' </summary>
    Public Function DaListaAlunosFiltroNome(ByVal Letra As String) As DataSet
        Return DB.Select(New Aggregate(IdentAluno.Pk_IdentAlunoColumn, "PK_Aluno", AggregateFunction.GroupBy), _
                                    New Aggregate(IdentAluno.NumeroProcessoColumn, "Processo", AggregateFunction.GroupBy), _
                                    New Aggregate(IdentAluno.NomeColumn, "Nome", AggregateFunction.GroupBy) _
                                    ).From(IdentAluno.Schema) _
        .Where(IdentAluno.Columns.Nome).Like(Letra) _
        .ExecuteDataSet()
    End Function

    ''' <summary>
    ''' Same filter and columns as the overload above, with SubSonic's Paged limiting the result to
    ''' the page numeroPagina of size tamanhoPagina.
    ''' </summary>
    Public Function DaListaAlunosFiltroNome(ByVal Letra As String, ByVal numeroPagina As Int32, ByVal tamanhoPagina As Int32) As DataSet
        Return DB.Select(New Aggregate(IdentAluno.Pk_IdentAlunoColumn, "PK_Aluno", AggregateFunction.GroupBy), _
                                    New Aggregate(IdentAluno.NumeroProcessoColumn, "Processo", AggregateFunction.GroupBy), _
                                    New Aggregate(IdentAluno.NomeColumn, "Nome", AggregateFunction.GroupBy) _
                                    ).From(IdentAluno.Schema) _
        .Where(IdentAluno.Columns.Nome).Like(Letra) _
        .Paged(numeroPagina, tamanhoPagina) _
        .ExecuteDataSet()
    End Function

    ''' <summary>
    ''' Returns students whose name starts with none of the letters A to Z, such as a name beginning
    ''' with a digit. Whether lowercase or accented first letters count as matches depends on the
    ''' database collation. A null name is dropped, because NOT LIKE on NULL is not true.
    ''' </summary>
    Public Function DaListaAlunosFiltroNomeCaractEstranhos() As DataSet
        Return DB.Select(New Aggregate(IdentAluno.Pk_IdentAlunoColumn, "PK_Aluno", AggregateFunction.GroupBy), _
                                    New Aggregate(IdentAluno.NumeroProcessoColumn, "Processo", AggregateFunction.GroupBy), _
                                    New Aggregate(IdentAluno.NomeColumn, "Nome", AggregateFunction.GroupBy) _
                                    ).From(IdentAluno.Schema) _
        .Where(IdentAluno.Columns.Nome).NotLike("A%").And(IdentAluno.Columns.Nome).NotLike("B%") _
        .And(IdentAluno.Columns.Nome).NotLike("C%").And(IdentAluno.Columns.Nome).NotLike("D%") _
        .And(IdentAluno.Columns.Nome).NotLike("E%").And(IdentAluno.Columns.Nome).NotLike("F%") _
        .And(IdentAluno.Columns.Nome).NotLike("G%").And(IdentAluno.Columns.Nome).NotLike("H%") _
        .And(IdentAluno.Columns.Nome).NotLike("I%").And(IdentAluno.Columns.Nome).NotLike("J%") _
        .And(IdentAluno.Columns.Nome).NotLike("K%").And(IdentAluno.Columns.Nome).NotLike("L%") _
        .And(IdentAluno.Columns.Nome).NotLike("M%").And(IdentAluno.Columns.Nome).NotLike("N%") _
        .And(IdentAluno.Columns.Nome).NotLike("O%").And(IdentAluno.Columns.Nome).NotLike("P%") _
        .And(IdentAluno.Columns.Nome).NotLike("Q%").And(IdentAluno.Columns.Nome).NotLike("R%") _
        .And(IdentAluno.Columns.Nome).NotLike("S%").And(IdentAluno.Columns.Nome).NotLike("T%") _
        .And(IdentAluno.Columns.Nome).NotLike("U%").And(IdentAluno.Columns.Nome).NotLike("V%") _
        .And(IdentAluno.Columns.Nome).NotLike("W%").And(IdentAluno.Columns.Nome).NotLike("X%") _
        .And(IdentAluno.Columns.Nome).NotLike("Y%").And(IdentAluno.Columns.Nome).NotLike("Z%") _
        .ExecuteDataSet()
    End Function

    ''' <summary>
    ''' Returns, but does not run, a SQL query for the keys of students in one school where any of
    ''' nine text columns contains the search words in order. The pattern is written into the query
    ''' as a quoted literal.
    ''' </summary>
    Public Function DaQueryListaPK_AlunosFiltroTexto(ByVal Procura As String, ByVal IDEscola As Int32) As String
        Dim U As New UtilService
        Dim Def As String = U.DaNomeBaseDados("SubSonicProviderIdentificacao")
        ' Each space-separated word is wrapped in % and the pieces are joined: "Ana Silva" gives
        ' "%Ana%%Silva%", which matches a value containing "Ana" followed somewhere later by
        ' "Silva". Two spaces in a row add an empty word, giving "%%", which matches anything.
        Dim arrSeparados As String() = Split(Procura, " ")
        Dim strSQL As String = ""

        For i As Integer = 0 To UBound(arrSeparados)
            If Trim(strSQL) = "" Then
                strSQL = "%" & arrSeparados(i) & "%"
            Else
                strSQL = strSQL & "%" & arrSeparados(i) & "%"
            End If
        Next
        If Trim(strSQL) = "" Then
            strSQL = "%" & Procura & "%"
        End If
        ' Single quotes are doubled because the pattern is placed inside a quoted SQL literal
        ' below: "O'Neil" becomes "%O''Neil%".
        strSQL = Replace(strSQL, "'", "''")

        ' Every table and column reference is written in full as [database].[dbo].table.column,
        ' where the database name comes from DaNomeBaseDados for the identification provider.
        Dim queryAcessoRelatorio As String = "SELECT [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " "
        queryAcessoRelatorio = queryAcessoRelatorio & "FROM [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & " "
        ' The school equality is ANDed with one parenthesised group of nine ORed LIKE tests, so a
        ' match in any column counts only within that school.
        queryAcessoRelatorio = queryAcessoRelatorio & "WHERE ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Fk_Escola & " = " & CStr(IDEscola) & ") "
        queryAcessoRelatorio = queryAcessoRelatorio & "AND (([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Nome & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pai & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Mae & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.N_Benef & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Cedula & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Passaporte & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Nib & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.OutroDocIdent & " LIKE '" & strSQL & "') "
        queryAcessoRelatorio = queryAcessoRelatorio & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NArquivoMorto & " LIKE '" & strSQL & "')) "
        ' Grouping on the key collapses matches from several columns into one row per student.
        queryAcessoRelatorio = queryAcessoRelatorio & "GROUP BY [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " "

        Return queryAcessoRelatorio
    End Function

    ''' <summary>
    ''' Returns, but does not run, a query for keys in one school where the number equals the
    ''' process number, any of the three fiscal numbers, or, compared as quoted text, OutroDocIdent
    ''' or NArquivoMorto. For example, 123 matches NumeroProcesso = 123 or OutroDocIdent = '123'.
    ''' </summary>
    Public Function DaQueryListaPK_AlunosFiltroNumero(ByVal Procura As Int32, ByVal IDEscola As Int32) As String
        Dim U As New UtilService
        Dim Def As String = U.DaNomeBaseDados("SubSonicProviderIdentificacao")
        Dim s As String = "SELECT [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " "
        s = s & "FROM [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & " "
        s = s & "WHERE ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Fk_Escola & " = " & CStr(IDEscola) & ") "
        s = s & "AND (([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NumeroProcesso & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.OutroDocIdent & " = '" & CStr(Procura) & "') "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NFiscal & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NFiscalMAE & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NFiscalPAI & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NArquivoMorto & " = '" & CStr(Procura) & "')) "
        s = s & "GROUP BY [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " "
        Return s
    End Function


    Public Function DaDataSetListaPK_AlunosFiltroTexto(ByVal Procura As String, ByVal IDEscola As Int32) As DataSet
        Dim U As New UtilService
        Dim Def As String = U.DaNomeBaseDados("SubSonicProviderIdentificacao")
        Dim arrSeparados As String() = Split(Procura, " ")
        Dim strSQL As String = ""

        For i As Integer = 0 To UBound(arrSeparados)
            If Trim(strSQL) = "" Then
                strSQL = "%" & arrSeparados(i) & "%"
            Else
                strSQL = strSQL & "%" & arrSeparados(i) & "%"
            End If
        Next
        If Trim(strSQL) = "" Then
            strSQL = "%" & Procura & "%"
        End If
        Dim s As String = "SELECT [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " AS FK_Aluno "
        s = s & "FROM [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & " "
        s = s & "WHERE ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Fk_Escola & " = " & CStr(IDEscola) & ") "
        s = s & "AND (([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Nome & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pai & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Mae & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.N_Benef & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Cedula & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Passaporte & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Nib & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.OutroDocIdent & " LIKE @Procura) "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NArquivoMorto & " LIKE @Procura)) "
        s = s & "GROUP BY [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " "
        ' The query runs through a SubSonic QueryCommand on the identification provider, and
        ' DataService.GetDataSet returns the results.
        Dim cmd As QueryCommand = New QueryCommand(s, "SubSonicProviderIdentificacao")
        cmd.AddParameter("@Procura", strSQL, DbType.String)
        Return DataService.GetDataSet(cmd)
    End Function

    ''' <summary>
    ''' Runs the number search from DaQueryListaPK_AlunosFiltroNumero, with the key aliased as
    ''' FK_Aluno. There are no parameters; both integers are written into the SQL with CStr.
    ''' </summary>
    Public Function DaDataSetListaPK_AlunosFiltroNumero(ByVal Procura As Int32, ByVal IDEscola As Int32) As DataSet
        Dim U As New UtilService
        Dim Def As String = U.DaNomeBaseDados("SubSonicProviderIdentificacao")
        Dim s As String = "SELECT [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " AS FK_Aluno "
        s = s & "FROM [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & " "
        s = s & "WHERE ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Fk_Escola & " = " & CStr(IDEscola) & ") "
        s = s & "AND (([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NumeroProcesso & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.OutroDocIdent & " = '" & CStr(Procura) & "') "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NFiscal & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NFiscalMAE & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NFiscalPAI & " = " & CStr(Procura) & ") "
        s = s & "OR ([" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.NArquivoMorto & " = '" & CStr(Procura) & "')) "
        s = s & "GROUP BY [" & Def & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & IdentAluno.Columns.Pk_IdentAluno & " "
        Dim cmd As QueryCommand = New QueryCommand(s, "SubSonicProviderIdentificacao")
        Return DataService.GetDataSet(cmd)
    End Function

    ''' <summary>
    ''' Returns the name from the last successful load, or "" when the column was null.
    ''' </summary>
    Public ReadOnly Property Nome() As String Implements IEntidade.Nome
        Get
            Return _Nome
        End Get
    End Property

    Public ReadOnly Property Processo() As Int32 Implements IEntidade.Processo
        Get
            Return _Processo
        End Get
    End Property

    ''' <summary>
    ''' Returns the primary key stored by LoadAluno, which is 0 until a row has been loaded.
    ''' </summary>
    Public ReadOnly Property PK_Alunos() As Int32 Implements IEntidade.PK_Alunos
        Get
            Return _PK_Aluno
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 both before any load and when the BI column was null.
    ''' </summary>
    Public ReadOnly Property BI() As Int32 Implements IEntidade.BI
        Get
            Return _BI
        End Get
    End Property

    Public ReadOnly Property Cedula() As String Implements IEntidade.Cedula
        Get
            Return _Cedula
        End Get
    End Property

    Public ReadOnly Property Mae() As String Implements IEntidade.Mae
        Get
            Return _Mae
        End Get
    End Property

    Public ReadOnly Property N_Benef() As String Implements IEntidade.N_Benef
        Get
            Return _N_Benef
        End Get
    End Property

    ''' <summary>
    ''' This and the two properties that follow return 0 when the matching fiscal-number column was
    ''' null.
    ''' </summary>
    Public ReadOnly Property NFiscal() As Integer Implements IEntidade.NFiscal
        Get
            Return _NFiscal
        End Get
    End Property

    Public ReadOnly Property NFiscalMae() As Integer Implements IEntidade.NFiscalMae
        Get
            Return _NFiscalMae
        End Get
    End Property

    Public ReadOnly Property NFiscalPai() As Integer Implements IEntidade.NFiscalPai
        Get
            Return _NFiscalPai
        End Get
    End Property

    Public ReadOnly Property NIB() As String Implements IEntidade.NIB
        Get
            Return _NIB
        End Get
    End Property

    Public ReadOnly Property Pai() As String Implements IEntidade.Pai
        Get
            Return _Pai
        End Get
    End Property

    Public ReadOnly Property Passaporte() As String Implements IEntidade.Passaporte
        Get
            Return _Passaporte
        End Get
    End Property

    ''' <summary>
    ''' Returns the age worked out when LoadAluno ran, or 0 when the birth date was null.
    ''' </summary>
    Public ReadOnly Property Idade() As Integer Implements IEntidade.Idade
        Get
            Return _Idade
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other properties, this one is writable and is not part of IEntidade. Setting it
    ''' changes only the in-memory value, since nothing in this class writes it back to the table.
    ''' </summary>
    Public Property Numero_Arquivo() As String
        Get
            Return _Numero_Arquivo
        End Get
        Set(value As String)
            _Numero_Arquivo = value
        End Set
    End Property

End Class
