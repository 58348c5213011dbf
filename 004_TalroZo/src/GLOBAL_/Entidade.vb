' Looks up students (IdentAluno rows) in the identification database: it resolves primary keys
' from process numbers, loads one student's details into read-only properties, and builds or runs
' free-text and numeric searches. LoadAluno is the only method that writes the private fields, and
' every property just reads them. Before any load they hold type defaults; after a load that finds
' no row they keep the earlier values. The text and number searches match IdentAluno columns
' directly. When ProcuraNoAgregado is set, they also match EncarregadoEducacao rows in the
' Identificacao, Profissional and Recorrente databases, then map those to student keys through
' Matricula rows in the checkEEsMatriculas_* helpers. DaQueryListaPK_AlunosFiltroTexto returns SQL
' and hands back the @Procura value through a ByRef argument, which
' DaDataSetListaPK_AlunosFiltroTexto then binds.
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace GLOBAL_
Public Class Entidade
    Private _PK_Aluno As Integer
    ''' <summary>
    ''' LoadAluno clears _Existe at the start of every call and sets it only when a row comes back,
    ''' so callers should check Existe before trusting the other properties.
    ''' </summary>
    Private _Existe As Boolean
    Private _Processo As Integer
    Private _Nome As String
    Private _IDEncarregadoEducacao As Integer
    Private _DataNascimento As String
    ''' <summary>
    ''' _Idade is set to 0 when Nascimento is null, so a 0 here does not by itself mean a computed
    ''' age.
    ''' </summary>
    Private _Idade As Integer
    Private _Pai As String
    Private _Mae As String
    Private _N_Benef As String
    Private _Cedula As String
    Private _Passaporte As String
    Private _NIB As String
    ''' <summary>
    ''' The numeric identity fields (_BI, _NFiscal, _NFiscalPai, _NFiscalMae) become 0 when their
    ''' column is null, while the optional string fields become an empty string.
    ''' </summary>
    Private _BI As Integer
    Private _NFiscal As Integer
    Private _NFiscalPai As Integer
    Private _NFiscalMae As Integer

    Public Sub New()
        _Existe = False
    End Sub

    ''' <summary>
    ''' Empty string when Nascimento was null; otherwise the CStr text of the database value, whose
    ''' format follows the current culture's conversion of a date.
    ''' </summary>
    Public ReadOnly Property DataNascimento As String
        Get
            Return _DataNascimento
        End Get
    End Property

    Public ReadOnly Property Existe As Boolean
        Get
            Return _Existe
        End Get
    End Property

    ''' <summary>
    ''' Dá o PK do Aluno, sabendo o ID da Escola e o número processo
    ''' </summary>
    Public Function DaPKAlunoPeloProcesso(ByVal NumeroProcesso As Integer, ByVal IDEscola As Integer) As Integer
        ' Both conditions are applied, so the key returned is the one for this NumeroProcesso
        ' within this Fk_Escola only. ExecuteScalar(Of Integer) reads just the first column of the
        ' first row returned.
        Return DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno) _
                       .From(DALIDENT.IdentAluno.Schema) _
                       .Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).IsEqualTo(NumeroProcesso) _
                          .And(DALIDENT.IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                       .ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>
    ''' Dá o PK do Aluno lista de processos e um ID escola
    ''' </summary>
    Public Function DaPKsAlunosPelosProcessos(ByVal lNumerosProcesso As List(Of Integer), ByVal IDEscola As Integer) As List(Of Integer)
        ' The process numbers become an IN list over NumeroProcesso, restricted to one school. The
        ' Pk_IdentAluno column of the result table is passed to DataTables.Distinct(Of Integer) to
        ' make the returned list. No ORDER BY is given, so callers cannot pair each key with its
        ' input number by position.
        Return Core.Extensions.Data.DataTables.Distinct(Of Integer)(DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno) _
            .From(DALIDENT.IdentAluno.Schema) _
                           .Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).In(lNumerosProcesso) _
                              .And(DALIDENT.IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                           .ExecuteDataSet.Tables(0), DALIDENT.IdentAluno.Columns.Pk_IdentAluno)
    End Function

    ''' <summary>
    ''' Queries IdentAluno by primary key and copies the returned row into the fields. A key with no
    ''' row leaves Existe False, but the other fields are not reset. AnoLectivo 0, the default,
    ''' measures age against the current date; any other value is used as the year of the reference
    ''' date.
    ''' </summary>
    Public Sub LoadAluno(ByVal PK_Aluno As Integer, Optional ByVal AnoLectivo As Integer = 0)
        Me._Existe = False
        Dim ds As DataSet = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, _
                                    DALIDENT.IdentAluno.Columns.NumeroProcesso, _
                                    DALIDENT.IdentAluno.Columns.Nome, _
                                    DALIDENT.IdentAluno.Columns.Nascimento, _
                                    DALIDENT.IdentAluno.Columns.Pai, _
                                    DALIDENT.IdentAluno.Columns.Mae, _
                                    DALIDENT.IdentAluno.Columns.N_Benef, _
                                    DALIDENT.IdentAluno.Columns.Cedula, _
                                    DALIDENT.IdentAluno.Columns.Passaporte, _
                                    DALIDENT.IdentAluno.Columns.Nib, _
                                    DALIDENT.IdentAluno.Columns.Bi, DALIDENT.IdentAluno.Columns.NFiscal, DALIDENT.IdentAluno.Columns.NFiscalMAE, DALIDENT.IdentAluno.Columns.NFiscalPAI).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(PK_Aluno).ExecuteDataSet
        ' If several rows came back, each would overwrite the fields in turn and the last row's
        ' values would remain.
        For Each row As DataRow In ds.Tables(0).Rows
            Me._Existe = True
            Me._PK_Aluno = CInt(row("PK_IdentAluno"))
            Me._Processo = CInt(row("NumeroProcesso"))
            Me._Nome = CStr(row("Nome"))
            ' A null Nascimento yields an empty date string and age 0. Otherwise the value is
            ' stored as text through CStr, and converted separately with CDate to compute the age.
            If row("Nascimento") Is DBNull.Value Then
                Me._DataNascimento = ""
                Me._Idade = 0
            Else
                Me._DataNascimento = CStr(row("Nascimento"))
                Dim UTI As New UtilService
                If AnoLectivo = 0 Then
                    Me._Idade = UTI.CalculaIdade(CDate(row("Nascimento")), DateTime.Now)
                Else
                    ' The reference date is 1 September of AnoLectivo. AnoLectivo 2023 gives
                    ' 1 September 2023, the date at which the age is taken.
                    Me._Idade = UTI.CalculaIdade(CDate(row("Nascimento")), New DateTime(AnoLectivo, 9, 1))
                End If
            End If
            ' Each optional text column maps DBNull to an empty string, so after a load that found
            ' a row these properties return "" rather than Nothing for missing data.
            If row("Pai") Is DBNull.Value Then
                Me._Pai = ""
            Else
                Me._Pai = CStr(row("Pai"))
            End If
            If row("Mae") Is DBNull.Value Then
                Me._Mae = ""
            Else
                Me._Mae = CStr(row("Mae"))
            End If
            If row("N_Benef") Is DBNull.Value Then
                Me._N_Benef = ""
            Else
                Me._N_Benef = CStr(row("N_Benef"))
            End If
            If row("Cedula") Is DBNull.Value Then
                Me._Cedula = ""
            Else
                Me._Cedula = CStr(row("Cedula"))
            End If
            If row("Passaporte") Is DBNull.Value Then
                Me._Passaporte = ""
            Else
                Me._Passaporte = CStr(row("Passaporte"))
            End If

            If row("NIB") Is DBNull.Value Then
                Me._NIB = ""
            Else
                Me._NIB = CStr(row("NIB"))
            End If
            ' CInt throws on DBNull, which is why each numeric column is tested for DBNull before
            ' conversion.
            If row("BI") Is DBNull.Value Then
                Me._BI = 0
            Else
                Me._BI = CInt(row("BI"))
            End If
            If row("NFiscal") Is DBNull.Value Then
                Me._NFiscal = 0
            Else
                Me._NFiscal = CInt(row("NFiscal"))
            End If
            If row("NFiscalPai") Is DBNull.Value Then
                Me._NFiscalPai = 0
            Else
                Me._NFiscalPai = CInt(row("NFiscalPai"))
            End If
            If row("NFiscalMae") Is DBNull.Value Then
                Me._NFiscalMae = 0
            Else
                Me._NFiscalMae = CInt(row("NFiscalMae"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Dá um array da lista dos PKs dos alunos com filtro no nome
    ''' </summary>
    Public Function DaListaPKAlunosFiltroNome(ByVal Letra As String) As List(Of Integer)
        ' Letra goes to LIKE unchanged, so the caller supplies the wildcards. "A%" returns keys of
        ' names starting with A, while "A" alone matches only a name exactly equal to A. No school
        ' filter is applied.
        Dim la As New List(Of Integer)
        Dim ds As DataSet = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).From(DALIDENT.IdentAluno.Schema). _
        Where(DALIDENT.IdentAluno.Columns.Nome).Like(Letra).ExecuteDataSet
        For Each row As DataRow In ds.Tables(0).Rows
            la.Add(CInt(row("Pk_IdentAluno")))
        Next
        Return la
    End Function

    ''' <summary>
    ''' Dá uma DT da lista dos PKs dos alunos com filtro no nome
    ''' </summary>
    Public Function DaListaAlunosFiltroNome(ByVal Letra As String) As DataSet
        ' Returns the rows grouped by key, process number and name, exposed under the aliases
        ' PK_Aluno, Processo and Nome. Letra follows the same wildcard rule as in
        ' DaListaPKAlunosFiltroNome.
        Dim ds As DataSet = DALIDENT.DB.Select(New SubSonic.Aggregate(DALIDENT.IdentAluno.Pk_IdentAlunoColumn, "PK_Aluno", AggregateFunction.GroupBy), New SubSonic.Aggregate(DALIDENT.IdentAluno.NumeroProcessoColumn, "Processo", AggregateFunction.GroupBy), New SubSonic.Aggregate(DALIDENT.IdentAluno.NomeColumn, "Nome", AggregateFunction.GroupBy)).From(DALIDENT.IdentAluno.Schema). _
        Where(DALIDENT.IdentAluno.Columns.Nome).Like(Letra).ExecuteDataSet
        Return ds
    End Function
    Public Function DaListaAlunosFiltroNome(ByVal Letra As String, ByVal numeroPagina As Integer, tamanhoPagina As Integer) As DataSet
        ' Same grouped query with SubSonic's Paged applied, so only the page numbered
        ' numeroPagina, of tamanhoPagina rows, is returned.
        Dim ds As DataSet = DALIDENT.DB.Select(New SubSonic.Aggregate(DALIDENT.IdentAluno.Pk_IdentAlunoColumn, "PK_Aluno", AggregateFunction.GroupBy), New SubSonic.Aggregate(DALIDENT.IdentAluno.NumeroProcessoColumn, "Processo", AggregateFunction.GroupBy), New SubSonic.Aggregate(DALIDENT.IdentAluno.NomeColumn, "Nome", AggregateFunction.GroupBy)).From(DALIDENT.IdentAluno.Schema). _
        Where(DALIDENT.IdentAluno.Columns.Nome).Like(Letra).Paged(numeroPagina, tamanhoPagina).ExecuteDataSet
        Return ds
    End Function
    ''' <summary>
    ''' Dá uma DT da lista dos PKs dos alunos com filtro no nome
    ''' </summary>
    Public Function DaListaAlunosFiltroNomeCaractEstranhos() As DataSet
        ' Returns students whose Nome starts with none of the 26 letters A to Z, for example names
        ' starting with a digit or a space. Whether lowercase or accented initials are also
        ' excluded depends on the column's collation. A null Nome fails every NOT LIKE test, so
        ' such rows are not returned.
        Dim ds As DataSet = DALIDENT.DB.Select(New SubSonic.Aggregate(DALIDENT.IdentAluno.Pk_IdentAlunoColumn, "PK_Aluno", AggregateFunction.GroupBy), New SubSonic.Aggregate(DALIDENT.IdentAluno.NumeroProcessoColumn, "Processo", AggregateFunction.GroupBy), New SubSonic.Aggregate(DALIDENT.IdentAluno.NomeColumn, "Nome", AggregateFunction.GroupBy)).From(DALIDENT.IdentAluno.Schema). _
        Where(DALIDENT.IdentAluno.Columns.Nome).NotLike("A%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("B%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("C%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("D%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("E%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("F%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("G%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("H%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("I%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("J%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("K%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("L%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("M%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("N%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("O%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("P%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("Q%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("R%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("S%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("T%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("U%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("V%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("W%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("X%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("Y%").And(DALIDENT.IdentAluno.Columns.Nome).NotLike("Z%").ExecuteDataSet
        Return ds
    End Function

    ''' <summary>
    ''' Dá a query necessária para obter a lista PK_AlunosdeAlunos filtrados por texto
    ''' </summary>
    Friend Function DaQueryListaPK_AlunosFiltroTexto(ByVal Procura As String, ByVal IDEscola As Integer, ByVal ProcuraNoAgregado As Boolean, ByVal UsaProfissional As Boolean, ByVal UsaRecorrente As Boolean, ByRef FiltroProcuraParametro As String) As String
        ' Builds, but does not run, the text search over one school's students. The search text is
        ' never placed in the SQL; it is handed back through FiltroProcuraParametro to be bound as
        ' @Procura. When ProcuraNoAgregado is set, the EncarregadoEducacao lookups below run
        ' immediately and their student keys are inlined, so the string reflects the data at build
        ' time. UsaProfissional and UsaRecorrente only matter when ProcuraNoAgregado is True.
        Dim rVal As String = ""

        'Para pesquisar cada sequencia de caractere
        Dim ArrayProcura As String() = Procura.Split(" ")
        ' Each space-separated word becomes %word%, and the pieces are joined with the empty rVal.
        ' For example, "Ana Silva" gives "%Ana%%Silva%", which LIKE matches only when Ana appears
        ' before Silva in the same column, so "Silva Ana" would not match that row. Repeated
        ' spaces add "%%" pieces that change nothing.
        Dim ProcuraFormatada As String = String.Join(rVal, From x In ArrayProcura Select "%{0}%".FormatWith(x.Trim))

        If (ProcuraFormatada.NullOrEmpty) Then
            ProcuraFormatada = "%" & Procura & "%"
        End If

        FiltroProcuraParametro = ProcuraFormatada

        Dim UTI As New UtilService
        ' bdName is the bracketed database name followed by a dot, prefixed to every table and
        ' column reference so each one names the Identificacao database explicitly.
        Dim bdName As String = "[{0}].".FormatWith(Core.SQL.GetBdName(Core.[Shared].BdItem.Identificacao))


        ' The school filter is ANDed with one parenthesised OR group, and every LIKE clause added
        ' before the closing parenthesis after the document columns belongs to that group. The key
        ' is aliased FK_Aluno, the column name DaDataSetListaPK_AlunosFiltroTexto reads.
        Dim sql As String = "SELECT " & bdName & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " FK_Aluno FROM " & bdName & "[dbo]." & DALIDENT.Tables.IdentAluno & " WHERE " & bdName & DALIDENT.IdentAluno.Fk_EscolaColumn.QualifiedName & " = " & IDEscola & " AND (" & UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.NomeColumn.QualifiedName, "@Procura")

        sql &= " OR " & UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.Id_IgefeColumn.QualifiedName, "@Procura") & " "

        If (ProcuraNoAgregado) Then

            ' Adds Pai and Mae names and emails, plus students whose NumeroProcesso is linked
            ' through RelacaoUtilizadorExternoAluno to a UtilizadorExterno whose Login matches.
            ' That subquery has no school test of its own; the outer Fk_Escola condition still
            ' applies because the clause sits inside the group.
            sql &= " OR " & String.Join(" OR ",
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.PaiColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.MaeColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.Email_PaiColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.Email_MaeColumn.QualifiedName, "@Procura"))

            'Adicionar o user da administracao/licenciamento -- filhos que estao associados a user _webuser 
            sql &= " OR (" & bdName & DALIDENT.IdentAluno.NumeroProcessoColumn.QualifiedName & " IN (SELECT RU." & DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Processo & " FROM " & bdName & "[dbo]." & DALIDENT.RelacaoUtilizadorExternoAluno.Schema.TableName & " AS RU  INNER JOIN " & bdName & "[dbo]." & DALIDENT.UtilizadorExterno.Schema.TableName & " AS U ON U." & DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno & " = RU." & DALIDENT.RelacaoUtilizadorExternoAluno.Columns.Fk_UtilizadorExterno & "  WHERE " & UTI.BuildLikeParam("U." & DALIDENT.UtilizadorExterno.Columns.Login, "@Procura") & "))"
        End If

        ' These document and account columns use the same @Procura pattern as the name, so a
        ' multi-word search must match its words in order within a single column. The trailing
        ' parenthesis closes the group opened after the school filter.
        sql &= " OR " & String.Join(" OR ",
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.N_BenefColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.CedulaColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.PassaporteColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.NibColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.OutroDocIdentColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.IbanColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.Swift_BicColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.NumSigoColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.NArquivoMortoColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.Id_IgefeColumn.QualifiedName, "@Procura"),
                   UTI.BuildLikeParam(bdName & DALIDENT.IdentAluno.EmailColumn.QualifiedName, "@Procura")) & ")"

        ' Student keys reached through EncarregadoEducacao matches are collected in LIdsAlunos,
        ' which each checkEEsMatriculas_* call fills in place, skipping keys already present.
        If (ProcuraNoAgregado) Then

            Dim LIdsAlunos As New List(Of Integer)
            'Neste ponto temos de fazer o check com as matriculas de acordo com os PKEEs

            'Temos de procurar os PKsEE associados a esta procura
            Dim LpksEE As List(Of Integer) = DaListaPK_EE_FiltroTexto_Regular(Procura)
            ' The Regular lookup always runs here. The Profissional and Recorrente lookups below
            ' add to the same list only when their flags are set.
            checkEEsMatriculas_Regular(LIdsAlunos, LpksEE)

            If (UsaProfissional) Then
                LpksEE = DaListaPK_EE_FiltroTexto_Profissional(Procura)
                checkEEsMatriculas_Profissional(LIdsAlunos, LpksEE)
            End If

            If (UsaRecorrente) Then
                Try
                    LpksEE = DaListaPK_EE_FiltroTexto_Recorrente(Procura)
                    checkEEsMatriculas_Recorrente(LIdsAlunos, LpksEE)
                Catch ex As Exception
                    'Excepto se a BD ainda não existir!
                End Try

            End If

            ' This clause sits outside the parenthesised group and is ORed with the whole
            ' school-filtered condition, which is why it repeats the Fk_Escola test. It is skipped
            ' when no key was found.
            If (LIdsAlunos.Count > 0) Then
                sql &= " OR (" & bdName & DALIDENT.IdentAluno.Fk_EscolaColumn.QualifiedName & " = " & IDEscola & " AND " & bdName & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " IN " & UtilService.BuildIN(LIdsAlunos, "") & ") "
            End If
        End If

        sql &= " GROUP BY " & bdName & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName

        rVal = sql

        Return rVal
    End Function

    ''' <summary>
    ''' Dá lista de PK_EE de acordo com um procura por texto
    ''' </summary>
    Friend Function DaListaPK_EE_FiltroTexto_Regular(ByVal Procura As String) As List(Of Integer)
        ' Runs against Identificacao and returns EncarregadoEducacao keys with Tipo greater than 2
        ' whose Nome, Email, EmailInstitucional or DocIdent matches the same word pattern as the
        ' student search. For "Ana Silva" that pattern is "%Ana%%Silva%". The parentheses keep the
        ' Tipo condition applied to every LIKE alternative.
        Dim rVal As String = ""

        'Para pesquisar cada sequencia de caractere
        Dim ArrayProcura As String() = Procura.Split(" ")
        Dim ProcuraFormatada As String = String.Join(rVal, From x In ArrayProcura Select "%{0}%".FormatWith(x.Trim))

        If (ProcuraFormatada.NullOrEmpty) Then
            ProcuraFormatada = "%" & Procura & "%"
        End If


        Dim UTI As New UtilService
        Dim bdName As String = "[{0}].".FormatWith(Core.SQL.GetBdName(Core.[Shared].BdItem.Identificacao))


        Dim query As String = "SELECT " & bdName & DALIDENT.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & " FROM " & bdName & "[dbo]." & DALIDENT.Tables.EncarregadoEducacao & " WHERE (" & bdName & DALIDENT.EncarregadoEducacao.TipoColumn.QualifiedName & " > 2) AND (" & UTI.BuildLikeParam(bdName & DALIDENT.EncarregadoEducacao.NomeColumn.QualifiedName, "@Procura")

        query &= " OR " & UTI.BuildLikeParam(bdName & DALIDENT.EncarregadoEducacao.EmailColumn.QualifiedName, "@Procura") & " "

        query &= " OR " & UTI.BuildLikeParam(bdName & DALIDENT.EncarregadoEducacao.EmailInstitucionalColumn.QualifiedName, "@Procura") & " "

        query &= " OR " & UTI.BuildLikeParam(bdName & DALIDENT.EncarregadoEducacao.DocIdentColumn.QualifiedName, "@Procura") & ") "

        query &= " GROUP BY " & bdName & DALIDENT.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName

        Dim DT As DataTable = SQL.Q(Core.[Shared].BdItem.Identificacao, query, SQL.Parameter("Procura", ProcuraFormatada))

        Return DT.ColumnAsList("Pk_EncarregadoEducacao")
    End Function

    ''' <summary>
    ''' Dá lista de PK_EE de acordo com um procura por texto 
    ''' </summary>
    Friend Function DaListaPK_EE_FiltroTexto_Profissional(ByVal Procura As String) As List(Of Integer)
        ' Same search against the Profissional database and its BriteRix.DAL tables. bdName is
        ' taken from BdItem.Profissional so the qualified names point at that database.
        Dim rVal As String = ""

        'Para pesquisar cada sequencia de caractere
        Dim ArrayProcura As String() = Procura.Split(" ")
        Dim ProcuraFormatada As String = String.Join(rVal, From x In ArrayProcura Select "%{0}%".FormatWith(x.Trim))

        If (ProcuraFormatada.NullOrEmpty) Then
            ProcuraFormatada = "%" & Procura & "%"
        End If


        Dim UTI As New UtilService
        Dim bdName As String = "[{0}].".FormatWith(Core.SQL.GetBdName(Core.[Shared].BdItem.Profissional))


        Dim query As String = "SELECT " & bdName & BriteRix.DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & " FROM " & bdName & "[dbo]." & BriteRix.DAL.Tables.EncarregadoEducacao & " WHERE (" & bdName & BriteRix.DAL.EncarregadoEducacao.TipoColumn.QualifiedName & " > 2) AND (" & UTI.BuildLikeParam(bdName & BriteRix.DAL.EncarregadoEducacao.NomeColumn.QualifiedName, "@Procura")

        query &= " OR " & UTI.BuildLikeParam(bdName & BriteRix.DAL.EncarregadoEducacao.EmailColumn.QualifiedName, "@Procura") & " "

        query &= " OR " & UTI.BuildLikeParam(bdName & BriteRix.DAL.EncarregadoEducacao.EmailInstitucionalColumn.QualifiedName, "@Procura") & " "

        query &= " OR " & UTI.BuildLikeParam(bdName & BriteRix.DAL.EncarregadoEducacao.DocIdentColumn.QualifiedName, "@Procura") & ") "

        query &= " GROUP BY " & bdName & BriteRix.DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName

        Dim DT As DataTable = SQL.Q(Core.[Shared].BdItem.Profissional, query, SQL.Parameter("Procura", ProcuraFormatada))

        Return DT.ColumnAsList("Pk_EncarregadoEducacao")
    End Function

    ''' <summary>
    ''' Dá lista de PK_EE de acordo com um procura por texto 
    ''' </summary>
    Friend Function DaListaPK_EE_FiltroTexto_Recorrente(ByVal Procura As String) As List(Of Integer)
        ' Same search against the Recorrente database, matching only Nome, Email and DocIdent;
        ' this query has no EmailInstitucional clause. DaQueryListaPK_AlunosFiltroTexto calls it
        ' inside a Try.
        Dim rVal As String = ""

        'Para pesquisar cada sequencia de caractere
        Dim ArrayProcura As String() = Procura.Split(" ")
        Dim ProcuraFormatada As String = String.Join(rVal, From x In ArrayProcura Select "%{0}%".FormatWith(x.Trim))

        If (ProcuraFormatada.NullOrEmpty) Then
            ProcuraFormatada = "%" & Procura & "%"
        End If


        Dim UTI As New UtilService
        Dim bdName As String = "[{0}].".FormatWith(Core.SQL.GetBdName(Core.[Shared].BdItem.Recorrente))


        Dim query As String = "SELECT " & bdName & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & " FROM " & bdName & "[dbo]." & GalmelioRecorrenteDAL.DAL.Tables.EncarregadoEducacao & " WHERE (" & bdName & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.TipoColumn.QualifiedName & " > 2) AND (" & UTI.BuildLikeParam(bdName & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.NomeColumn.QualifiedName, "@Procura")

        query &= " OR " & UTI.BuildLikeParam(bdName & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.EmailColumn.QualifiedName, "@Procura") & " "

        query &= " OR " & UTI.BuildLikeParam(bdName & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.DocIdentColumn.QualifiedName, "@Procura") & ") "

        query &= " GROUP BY " & bdName & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName

        Dim DT As DataTable = SQL.Q(Core.[Shared].BdItem.Recorrente, query, SQL.Parameter("Procura", ProcuraFormatada))

        Return DT.ColumnAsList("Pk_EncarregadoEducacao")
    End Function

    ''' <summary>
    ''' Returns SQL without running it. Procura and IDEscola are integers concatenated into the
    ''' text, so no parameters are needed. With Procura 1234 and school 7, it matches school 7 rows
    ''' whose NumeroProcesso, Bi or NFiscal equals 1234, plus NFiscalMAE or NFiscalPAI when
    ''' ProcuraNoAgregado is set. The database name comes from UTI.DaNomeBaseDados rather than
    ''' Core.SQL.GetBdName.
    ''' </summary>
    Public Function DaQueryListaPK_AlunosFiltroNumero(ByVal Procura As Integer, _
                                                      ByVal IDEscola As Integer, _
                                                      ByVal ProcuraNoAgregado As Boolean) As String
        Dim UTI As New UtilService
        Dim DBIdent As String = UTI.DaNomeBaseDados("SubSonicProviderIdentificacao")

        Dim sql As String = "SELECT [" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " "
        sql &= "FROM [" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & " "
        sql &= "WHERE ([" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.Fk_Escola & " = " & IDEscola & ") "
        sql &= "AND (([" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.NumeroProcesso & " = " & Procura & ") "
        sql &= "OR ([" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.Bi & " = " & Procura & ") "
        sql &= "OR ([" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.NFiscal & " = " & Procura & ") "
        If ProcuraNoAgregado Then
            sql &= "OR ([" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.NFiscalMAE & " = " & Procura & ") "
            sql &= "OR ([" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.NFiscalPAI & " = " & Procura & ") "
        End If
        ' Closes the OR group opened after the school test, so the school condition applies to
        ' every alternative.
        sql &= ") "
        sql &= "GROUP BY [" & DBIdent & "].[dbo]." & DALIDENT.Tables.IdentAluno & "." & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " "
        Return sql
    End Function

    ''' <summary>
    ''' Dá um DATASET com a sql de uma query de acordo com um procura (string) e escola
    ''' </summary>
    Public Function DaDataSetListaPK_AlunosFiltroTexto(ByVal Procura As String, ByVal IDEscola As Integer, ByVal ProcuraNoAgregado As Boolean, ByVal UsaProfissional As Boolean, ByVal UsaRecorrente As Boolean) As List(Of Integer)
        ' The query must be built before it runs, because building it sets FiltroProcuraParametro,
        ' which is then bound as @Procura. Despite the name, the method returns a List(Of Integer)
        ' of student keys taken from the FK_Aluno alias.
        Dim sqldataset As New List(Of Integer)

        Dim FiltroProcuraParametro As String = Nothing

        Dim query As String = DaQueryListaPK_AlunosFiltroTexto(Procura, IDEscola, ProcuraNoAgregado, UsaProfissional, UsaRecorrente, FiltroProcuraParametro)
        Using dt As DataTable = SQL.Q(Core.[Shared].BdItem.Identificacao, query, SQL.Parameter("Procura", FiltroProcuraParametro))
            sqldataset = Core.Extensions.Data.DataTables.Distinct(dt, "FK_Aluno")
        End Using

        Return sqldataset
    End Function


    ''' <summary>
    ''' Dá uma DT da sql de uma query de acordo com um procura (string) e escola
    ''' </summary>
    Public Function DaDataTableListaPK_AlunosFiltroNumero(ByVal procura As Integer, ByVal pkEscola As Integer, ByVal procuraNoAgregado As Boolean, ByVal UsaProfissional As Boolean, ByVal UsaRecorrente As Boolean) As List(Of Integer)


        ' The SELECT and FROM come from SubSonic's BuildSqlStatement, with the alias FK_Aluno
        ' written into the column text. The WHERE clause is appended as a string with unqualified
        ' column names.
        Dim Query As String = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " FK_Aluno").From(DALIDENT.IdentAluno.Schema).BuildSqlStatement
        ' procura is bound twice: @procura holds its text for the equality tests, and @procuraLike
        ' adds a trailing % for a prefix match on OutroDocIdent. For procura 123, a NumeroProcesso
        ' of 123 matches, and an OutroDocIdent of "12345" matches through "123%".
        Query &= " WHERE " & DALIDENT.IdentAluno.Columns.Fk_Escola & " = @pkEscola AND " &
        "(" & DALIDENT.IdentAluno.Columns.NumeroProcesso & " = @procura OR " &
        DALIDENT.IdentAluno.Columns.OutroDocIdent & " like @procuraLike OR " &
        DALIDENT.IdentAluno.Columns.NFiscal & " = @procura OR " &
        DALIDENT.IdentAluno.Columns.NArquivoMorto & " = @procura OR " &
        DALIDENT.IdentAluno.Columns.N_Benef & " = @procura OR " &
        DALIDENT.IdentAluno.Columns.Nib & " = @procura OR " &
        DALIDENT.IdentAluno.Columns.Id_Igefe & " = @procura OR " &
        DALIDENT.IdentAluno.Columns.NumSigo & " = @procura"


        If procuraNoAgregado Then
            Query &= " OR " & DALIDENT.IdentAluno.Columns.NFiscalMAE & " = @procura" & _
                 " OR " & DALIDENT.IdentAluno.Columns.NFiscalPAI & " = @procura"
        End If
        Query &= ")"
        ' This first query runs on the Ident connection, and its FK_Aluno values become the list
        ' that the lookups below extend.
        Dim sqldataset = Core.Extensions.Data.DataTables.Distinct(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, Query, SQL.Parameter("pkEscola", pkEscola), SQL.Parameter("procura", procura.ToString), SQL.Parameter("procuraLike", procura & "%")), "FK_Aluno")

        If procuraNoAgregado Then
            'Do EEs
            Query = DALIDENT.DB.Select(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).From(DALIDENT.EncarregadoEducacao.Schema).BuildSqlStatement
            ' A guardian matches when Tipo is greater than 2 and either DocIdent starts with the
            ' number or Nif or Niss equals it. checkEEsMatriculas_Regular then appends the matched
            ' guardians' students directly to sqldataset, without a school condition.
            Query &= " WHERE " & DALIDENT.EncarregadoEducacao.Columns.Tipo & " > 2 AND " &
        "(" & DALIDENT.EncarregadoEducacao.Columns.DocIdent & " like @procuraLike OR " &
        DALIDENT.EncarregadoEducacao.Columns.Nif & " = @procura OR " &
        DALIDENT.EncarregadoEducacao.Columns.Niss & " = @procura" & ")"

            Dim SQLDatasetEEs As List(Of Integer) = Core.Extensions.Data.DataTables.Distinct(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, Query, SQL.Parameter("procura", procura.ToString), SQL.Parameter("procuraLike", procura & "%")), "Pk_EncarregadoEducacao")

            checkEEsMatriculas_Regular(sqldataset, SQLDatasetEEs)

            If (UsaProfissional) Then
                Query = BriteRix.DAL.DB.Select(BriteRix.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).From(BriteRix.DAL.EncarregadoEducacao.Schema).BuildSqlStatement
                Query &= " WHERE " & BriteRix.DAL.EncarregadoEducacao.Columns.Tipo & " > 2 AND " &
                "(" & BriteRix.DAL.EncarregadoEducacao.Columns.DocIdent & " like @procuraLike OR " &
                BriteRix.DAL.EncarregadoEducacao.Columns.Nif & " = @procura OR " &
                BriteRix.DAL.EncarregadoEducacao.Columns.Niss & " = @procura" & ")"

                SQLDatasetEEs = Core.Extensions.Data.DataTables.Distinct(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, Query, SQL.Parameter("procura", procura.ToString), SQL.Parameter("procuraLike", procura & "%")), "Pk_EncarregadoEducacao")

                checkEEsMatriculas_Profissional(sqldataset, SQLDatasetEEs)
            End If

            If (UsaRecorrente) Then
                Try
                    Query = GalmelioRecorrenteDAL.DAL.DB.Select(GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).From(GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.Schema).BuildSqlStatement
                    ' The Recorrente query has no Niss test. Any exception in this block is caught
                    ' and discarded, so the method still returns the students found so far.
                    Query &= " WHERE " & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Tipo & " > 2 AND " &
                    "(" & GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.Columns.DocIdent & " like @procuraLike OR " &
                    GalmelioRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Nif & " = @procura)"

                    SQLDatasetEEs = Core.Extensions.Data.DataTables.Distinct(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Recorrente, Query, SQL.Parameter("procura", procura.ToString), SQL.Parameter("procuraLike", procura & "%")), "Pk_EncarregadoEducacao")

                    checkEEsMatriculas_Recorrente(sqldataset, SQLDatasetEEs)

                Catch ex As Exception

                End Try

            End If
        End If
        Return sqldataset
    End Function

    ''' <summary>
    ''' Adds to LIdsAlunos the Fk_Aluno of every Matricula in the Regular database whose
    ''' Fk_EncarregadoEducacao is in LpksEE. The list is a reference type, so the caller sees the
    ''' additions even though it is passed ByVal. Existing keys and rows that yield 0 are skipped: a
    ''' list {5} with enrollment keys 5, 8 and 0 becomes {5, 8}.
    ''' </summary>
    Private Sub checkEEsMatriculas_Regular(ByVal LIdsAlunos As List(Of Integer), ByVal LpksEE As List(Of Integer))

        ' An empty LpksEE returns at once without querying and leaves LIdsAlunos unchanged.
        If (LpksEE.Count = 0) Then
            'Não há 
            Return
        End If

        'Efetuar a procura nas marticulas 
        Dim query As String = "SELECT DISTINCT " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " "
        query &= "FROM " & DALENSINOBASICO.Tables.Matricula & " "
        ' UtilService.BuildIN inlines the key list, and the table and columns are unqualified, so
        ' the query resolves against whatever database BdItem.Regular connects to.
        query &= "WHERE (" & DALENSINOBASICO.Matricula.Fk_EncarregadoEducacaoColumn.QualifiedName & " IN " & UtilService.BuildIN(LpksEE, "") & ") "

        Dim DT As DataTable = SQL.Q(Core.[Shared].BdItem.Regular, query, SQL.EmptyParam)
        For Each row As DataRow In DT.Rows
            Dim PK_ALuno As Integer = row.Try("Fk_Aluno", 0)
            If (PK_ALuno = 0) Then
                'isto não deve acontecer
            Else
                If (LIdsAlunos.Contains(PK_ALuno)) Then
                    'Já existe
                Else
                    LIdsAlunos.Add(PK_ALuno)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Same merge against the Profissional database. Here the guardian column of Matricula is
    ''' EncarregadoEducacao rather than Fk_EncarregadoEducacao.
    ''' </summary>
    Private Sub checkEEsMatriculas_Profissional(ByVal LIdsAlunos As List(Of Integer), ByVal LpksEE As List(Of Integer))

        If (LpksEE.Count = 0) Then
            'Não há 
            Return
        End If

        'Efetuar a procura nas marticulas 
        Dim query As String = "SELECT DISTINCT " & BriteRix.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " "
        query &= "FROM " & BriteRix.DAL.Tables.Matricula & " "
        query &= "WHERE (" & BriteRix.DAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & " IN " & UtilService.BuildIN(LpksEE, "") & ") "

        Dim DT As DataTable = SQL.Q(Core.[Shared].BdItem.Profissional, query, SQL.EmptyParam)
        For Each row As DataRow In DT.Rows
            Dim PK_ALuno As Integer = row.Try("Fk_Aluno", 0)
            If (PK_ALuno = 0) Then
                'isto não deve acontecer
            Else
                If (LIdsAlunos.Contains(PK_ALuno)) Then
                    'Já existe
                Else
                    LIdsAlunos.Add(PK_ALuno)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same merge against the Recorrente database. Both callers wrap it in a Try, so an exception
    ''' raised here is discarded there.
    ''' </summary>
    Private Sub checkEEsMatriculas_Recorrente(ByVal LIdsAlunos As List(Of Integer), ByVal LpksEE As List(Of Integer))

        If (LpksEE.Count = 0) Then
            'Não há 
            Return
        End If

        'Efetuar a procura nas marticulas 
        Dim query As String = "SELECT DISTINCT " & GalmelioRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " "
        query &= "FROM " & GalmelioRecorrenteDAL.DAL.Tables.Matricula & " "
        query &= "WHERE (" & GalmelioRecorrenteDAL.DAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & " IN " & UtilService.BuildIN(LpksEE, "") & ") "

        Dim DT As DataTable = SQL.Q(Core.[Shared].BdItem.Recorrente, query, SQL.EmptyParam)
        For Each row As DataRow In DT.Rows
            Dim PK_ALuno As Integer = row.Try("Fk_Aluno", 0)
            If (PK_ALuno = 0) Then
                'isto não deve acontecer
            Else
                If (LIdsAlunos.Contains(PK_ALuno)) Then
                    'Já existe
                Else
                    LIdsAlunos.Add(PK_ALuno)
                End If
            End If
        Next
    End Sub


    ' --------------------------------------------------------------------------------
    ' PROPRIEDADES
    ' --------------------------------------------------------------------------------

#Region "Propriedades"

    Public ReadOnly Property Nome() As String
        Get
            Return _Nome
        End Get
    End Property
    Public ReadOnly Property Processo() As Integer
        Get
            Return _Processo
        End Get
    End Property
    ''' <summary>
    ''' Returns the single key stored by LoadAluno, despite the plural name.
    ''' </summary>
    Public ReadOnly Property PK_Alunos() As Integer
        Get
            Return _PK_Aluno
        End Get
    End Property
    Public ReadOnly Property BI() As Integer
        Get
            Return _BI
        End Get
    End Property
    Public ReadOnly Property Cedula() As String
        Get
            Return _Cedula
        End Get
    End Property
    Public ReadOnly Property Mae() As String
        Get
            Return _Mae
        End Get
    End Property
    Public ReadOnly Property N_Benef() As String
        Get
            Return _N_Benef
        End Get
    End Property

    Public ReadOnly Property NFiscal() As Integer
        Get
            Return _NFiscal
        End Get
    End Property
    Public ReadOnly Property NFiscalMae() As Integer
        Get
            Return _NFiscalMae
        End Get
    End Property
    Public ReadOnly Property NFiscalPai() As Integer
        Get
            Return _NFiscalPai
        End Get
    End Property

    Public ReadOnly Property NIB() As String
        Get
            Return _NIB
        End Get
    End Property
    Public ReadOnly Property Pai() As String
        Get
            Return _Pai
        End Get
    End Property
    Public ReadOnly Property Passaporte() As String
        Get
            Return _Passaporte
        End Get
    End Property
    ''' <summary>
    ''' Age computed at load time; it is 0 when no birth date was stored.
    ''' </summary>
    Public ReadOnly Property Idade() As Integer
        Get
            Return _Idade
        End Get
    End Property

#End Region
End Class
End Namespace
