' Builds a per-student export table by running embedded SQL scripts against the database of each
' teaching track. The regular track is always queried, and the constructor flags add the
' professional, recurrent and EFA tracks. DaAlunos merges the tracks, fills in a head-school code
' and name, and annotates each row with e-mail cleanup, AEC disciplines, a decided-measures flag
' and a course code. It then keeps only each student's latest enrollment rows. GetSaidas and
' DaIdsAlunos use the same flags, and every query is scoped to the stored AnoLetivo.
Imports System.Data
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports TalroZo.GLOBAL_
Imports System.Collections.Generic
Imports Newtonsoft.Json
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoSecundario

Public Class UnicardService

    ''' <summary>
    ''' School year that is formatted into every embedded script and bound as a parameter in the
    ''' direct queries.
    ''' </summary>
    Private AnoLetivo As Integer
    ''' <summary>
    ''' The three Tem* flags only decide which optional track databases are queried in DaAlunos,
    ''' GetSaidas and DaIdsAlunos; the regular track is queried regardless.
    ''' </summary>
    Private TemProfissional As Boolean
    Private TemRecorrente As Boolean
    Private TemEFA As Boolean

    ''' <summary>
    ''' Leaves AnoLetivo at 0 and all track flags False, so only GetUnicardSigeLink and
    ''' GetDisciplinasAECDoAluno are meaningful without the other constructor.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(_AnoLetivo As Integer, _temProfissional As Boolean, _temRecorrente As Boolean, _temEFA As Boolean)
        AnoLetivo = _AnoLetivo
        TemProfissional = _temProfissional
        TemRecorrente = _temRecorrente
        TemEFA = _temEFA
    End Sub


    ''' <summary>
    ''' Returns an empty string both when the school has no configuration row and when its URL
    ''' column is DBNull; otherwise it returns the trimmed URL.
    ''' </summary>
    Public Function GetUnicardSigeLink(FKEscola As Integer) As String
        Dim config As New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, FKEscola)
        If config.IsNew Then Return ""
        If config.URLSige Is DBNull.Value Then Return ""
        Return Trim(config.URLSige)
    End Function

    ''' <summary>
    ''' A filtroData equal to Nothing (Date's default value) means no modified-date filter, so the
    ''' full year is exported. Merge appends the optional tracks' rows to the regular table and, by
    ''' default, adds any columns the regular table lacks.
    ''' </summary>
    Public Function DaAlunos(filtroData As Date, onlyFirstValidEmail As Boolean) As DataTable

        Dim data As New DataTable

        data = DaAlunosRegular(filtroData)

        If TemProfissional Then
            data.Merge(DaAlunosProfissional(filtroData))
        End If
        If TemRecorrente Then
            data.Merge(DaAlunosRecorrente(filtroData))
        End If
        If TemEFA Then
            data.Merge(DaAlunosEFA(filtroData))
        End If

        Dim utilService As New UtilService

        ' Resolves the head school: the school flagged with fk_escolasede = 1 is used first. If
        ' its code starts with "1", it is replaced by the head entry found in escolas_MISI for
        ' that Agrup_ID. Without a flagged school, the first active school is used, and both
        ' values stay empty when nothing is found.
        Dim dt As DataTable = Q(BdItem.IGEFE, "select CodigoEscolaMISI,  NomeEscola from D_EscolasAgrupamento  Where fk_escolasede = 1;", EmptyParam)
        Dim codEscolaSede As String = ""
        Dim nomeEscolaSede As String = ""
        If (dt.Rows.Count > 0) Then
            codEscolaSede = DataRows.Try(dt.Rows(0), "CodigoEscolaMISI")
            nomeEscolaSede = DataRows.Try(dt.Rows(0), "NomeEscola")
            If (codEscolaSede.StartsWith("1")) Then
                Dim dtSede As DataTable = Q(BdItem.OG, "select Cod_escola, Nome from escolas_MISI where Agrup_ID = @codEscolaSede and Sede in ('S', 'True','1','Yes');", Parameter("codEscolaSede", codEscolaSede))
                If (dtSede.Rows.Count > 0) Then
                    codEscolaSede = DataRows.Try(dtSede.Rows(0), "Cod_escola")
                    nomeEscolaSede = DataRows.Try(dtSede.Rows(0), "Nome")
                End If
            End If
        Else
            dt = Q(BdItem.IGEFE, "select top 1 CodigoEscolaMISI,  NomeEscola from D_EscolasAgrupamento  Where Activa = 1;", EmptyParam)
            If (dt.Rows.Count > 0) Then
                codEscolaSede = DataRows.Try(dt.Rows(0), "CodigoEscolaMISI")
                nomeEscolaSede = DataRows.Try(dt.Rows(0), "NomeEscola")
            End If
        End If

        ' Query results can carry read-only columns, and the loop below writes into several of
        ' them. When there are no rows, nothing is written, so the loop is skipped.
        If data.Rows.Count > 0 Then
            For Each col As DataColumn In data.Columns
                col.ReadOnly = False
            Next
        End If


        Dim idsAlunosDL54 As List(Of Integer) = GetIdsAlunosDL54(AnoLetivo)

        ' The default of False fills existing rows when the column is added; each row is then set
        ' explicitly below.
        Dim coMedidasAdicionais As New DataColumn("MedidasAdicionais", GetType(Boolean))
        coMedidasAdicionais.DefaultValue = False
        data.Columns.Add(coMedidasAdicionais)

        ' Collects every enrollment date seen for each IdAluno in this first pass, so the second
        ' pass can compare each row against that student's latest date.
        Dim datasMatricula As New Dictionary(Of Integer, List(Of Date))

        For Each row As DataRow In data.Rows
            Dim codigoMISI = DataRows.Try(row, "CodigoEscolaMISI")
            ' Rows with a blank school code, or a code starting with "1", take the head school's
            ' code and name, but only if a head school was resolved above.
            If (String.IsNullOrWhiteSpace(codigoMISI) OrElse codigoMISI.StartsWith("1")) AndAlso Not String.IsNullOrEmpty(codEscolaSede) Then
                row("CodigoEscolaMISI") = codEscolaSede
                row("Escola") = nomeEscolaSede
            End If

            ' 1900-01-01 stands in for a null date or one shorter than 8 characters. The second
            ' pass must compute the date exactly the same way, or no row would match the maximum.
            Dim dataMat As Date = New DateTime(1900, 1, 1).Date

            If row("DataMatricula") IsNot DBNull.Value Then
                If Trim(row("DataMatricula")).Length >= 8 Then
                    dataMat = DataRows.Try(Of Date)(row, "DataMatricula", New DateTime(1900, 1, 1))
                End If
            End If

            ' A missing IdAluno becomes 0, so all such rows share one date list and compete with
            ' each other in the dedupe.
            Dim idAluno As Integer = DataRows.Try(row, "IdAluno", 0)
            If datasMatricula.ContainsKey(idAluno) Then
                datasMatricula(idAluno).Add(dataMat)
            Else
                datasMatricula(idAluno) = {dataMat}.ToList()
            End If

            ' Each address field is replaced by its first valid address, or by an empty string
            ' when none is valid.
            If (onlyFirstValidEmail) Then
                row("Email") = GetFirstValidEmail(DataRows.Try(Of String)(row, "Email", ""))
                row("Pai_Email") = GetFirstValidEmail(DataRows.Try(Of String)(row, "Pai_Email", ""))
                row("Mae_Email") = GetFirstValidEmail(DataRows.Try(Of String)(row, "Mae_Email", ""))
                row("EE_Email") = GetFirstValidEmail(DataRows.Try(Of String)(row, "EE_Email", ""))
            End If

            Dim idTurma As String = DataRows.Try(Of String)(row, "Id_Turma", "")

            ' For AEC rows, the numeric class id comes from Id_Turma with its "REG_" prefix
            ' removed; for example, "REG_123" gives 123, and an unparsable value gives 0. The
            ' enrollment for that student and class is looked up, and its AEC discipline names are
            ' stored as a JSON array string.
            If DataRows.Try(Of Boolean)(row, "TemAEC", False) Then
                Dim idTurmaNumero As Integer = utilService.CInteger(idTurma.Replace("REG_", ""), 0)
                Dim sqlMatricula As New EnsinoBasico.MatriculaService
                Dim idMatricula As Integer = sqlMatricula.DaIDMatriculaAluno(idAluno, idTurmaNumero)
                Dim disciplinas As List(Of String) = GetDisciplinasAECDoAluno(idMatricula)
                row("DisciplinasAEC") = JsonConvert.SerializeObject(disciplinas)

            End If

            row("MedidasAdicionais") = idsAlunosDL54.Contains(idAluno)

            ' Only regular-track classes ("REG_" prefix) in years 10, 11 or 12 get a course code,
            ' derived from Codigo_Interno. That is the only use of Codigo_Interno before the
            ' column is dropped.
            If idTurma.StartsWith("REG_") AndAlso New Integer() {10, 11, 12}.Contains(utilService.CInteger(DataRows.Try(Of String)(row, "Ano", ""), 0)) Then
                row("CodigoReferencialCurso") = ExamesSecundarioService.GetCodigoENESCurso(DataRows.Try(row, "Codigo_Interno", 0), False)
            End If

        Next

        ' Walks backwards so removing a row does not shift the indexes still to be visited. A row
        ' survives only if its date equals the student's latest date. For example, a student with
        ' rows dated 2023-09-10 and blank (1900-01-01) keeps only the first row, while two rows
        ' with the same latest date are both kept.
        For index = data.Rows.Count - 1 To 0 Step -1

            Dim row = data.Rows(index)
            Dim idAluno As Integer = DataRows.Try(row, "IdAluno", 0)

            Dim dataMat As Date = New DateTime(1900, 1, 1).Date

            If row("DataMatricula") IsNot DBNull.Value Then
                If Trim(row("DataMatricula")).Length >= 8 Then
                    dataMat = DataRows.Try(Of Date)(row, "DataMatricula", New DateTime(1900, 1, 1))
                End If
            End If

            Dim datas As List(Of Date) = datasMatricula.Try(idAluno, Nothing)
            If (datas Is Nothing) Then Continue For

            If dataMat = datas.Max Then Continue For

            data.Rows.Remove(row)

        Next

        ' DataColumnCollection.Remove throws when the column is absent, so the merged result must
        ' contain Codigo_Interno.
        data.Columns.Remove("Codigo_Interno")

        Return data

    End Function

    Private Function GetFirstValidEmail(email As String) As String


        If String.IsNullOrWhiteSpace(email) Then Return email

        Dim _retMail = Trim(email)
        Dim utilService As New UtilService

        Dim separators = {",", ";", ":", "|", " ", "/", "\", "#"}

        Dim result As String() = email.Split(separators, StringSplitOptions.RemoveEmptyEntries)

        ' Input made only of separators, such as ",;", yields no pieces, so the trimmed original
        ' is validated instead.
        If result.Length = 0 Then
            Return If(utilService.EmailValido(_retMail), _retMail, "")
        End If

        For Each ret As String In result

            Dim retMail = Trim(ret)

            If (utilService.EmailValido(retMail)) Then
                Return retMail
            End If

        Next

        Return ""


    End Function

    ''' <summary>
    ''' Produces " isnull(col,'d')&gt;= 'd' ", so a null column compares equal to the filter date
    ''' and the row passes.
    ''' </summary>
    Private Function BuildFiltroData(coluna As String, filtroData As Date) As String
        Return String.Format(" isnull({0},'{1}')>= '{1}' ", coluna, filtroData.ToSqlDate)
    End Function

    ''' <summary>
    ''' Produces an " and (...) " fragment that is appended to the script's own WHERE clause. A row
    ''' passes if its enrollment, its student identity record or its class was modified on or after
    ''' the date.
    ''' </summary>
    Private Function BuildFiltros(colunaModifiedMatricula As String, colunaModifiedTurma As String, filtroData As Date)
        Dim where As String = String.Format(" and ({0} or {1} or {2}) ",
                                            BuildFiltroData(colunaModifiedMatricula, filtroData),
                                            BuildFiltroData("I." + DALIDENT.IdentAluno.Columns.ModifiedOn, filtroData),
                                            BuildFiltroData(colunaModifiedTurma, filtroData))
        Return where
    End Function

    ''' <summary>
    ''' Same as the overload above but without the class condition; only the EFA query uses it.
    ''' </summary>
    Private Function BuildFiltros(colunaModifiedMatricula As String, filtroData As Date)
        Dim where As String = String.Format(" and ({0} or {1}) ",
                                            BuildFiltroData(colunaModifiedMatricula, filtroData),
                                            BuildFiltroData("I." + DALIDENT.IdentAluno.Columns.ModifiedOn, filtroData))
        Return where
    End Function

    ''' <summary>
    ''' When filtering by date, rows whose class designation starts with 'Imp.Matr.Elec.' are also
    ''' excluded. This applies only to incremental exports, not to the full-year one.
    ''' </summary>
    Private Function DaAlunosRegular(filtroData As Date) As DataTable

        Dim inovarBd As String = SQL.GetBdName(BdItem.INOVAR)

        Dim where As String = ""

        If filtroData <> Nothing Then
            where = BuildFiltros(inovarBd + "." + DALENSINOBASICO.Matricula.ModifiedOnColumn.QualifiedName,
                                             inovarBd + "." + DALENSINOBASICO.Turma.ModifiedOnColumn.QualifiedName, filtroData)
            Dim filterImportMatricula As String = String.Format(" and {0} not like 'Imp.Matr.Elec.%' ", (inovarBd + "." + DALENSINOBASICO.Turma.DesignacaoColumn.QualifiedName))
            where &= filterImportMatricula

        End If

        ' The script's placeholders are filled in this order: identity database, OG database,
        ' track database, school year, extra WHERE fragment. The other track loaders rely on the
        ' same order.
        Dim sqlText = EmbeddedResourceLoader.LoadEmbeddedText("Unicard_PreCicloUm.sql").FormatWith(SQL.GetBdName(BdItem.IGEFE), SQL.GetBdName(BdItem.OG), inovarBd, AnoLetivo, where)

        Return Q(BdItem.INOVAR, sqlText, EmptyParam)

    End Function

    Private Function DaAlunosProfissional(filtroData As Date) As DataTable

        Dim inovarProfBD As String = SQL.GetBdName(BdItem.INOVAR_PROFISSIONAL)

        Dim where As String = ""

        If filtroData <> Nothing Then
            where = BuildFiltros(inovarProfBD + "." + BriteRix.DAL.Matricula.ModifiedOnColumn.QualifiedName, inovarProfBD + "." + BriteRix.DAL.Turma.ModifiedOnColumn.QualifiedName, filtroData)

        End If

        Dim sqlText = EmbeddedResourceLoader.LoadEmbeddedText("Unicard_Profissional.sql").FormatWith(SQL.GetBdName(BdItem.IGEFE), SQL.GetBdName(BdItem.OG), inovarProfBD, AnoLetivo, where)

        Return Q(BdItem.INOVAR_PROFISSIONAL, sqlText, EmptyParam)

    End Function

    Private Function DaAlunosRecorrente(filtroData As Date) As DataTable

        Dim inovarRecorrenteBD As String = SQL.GetBdName(BdItem.INOVAR_RECORRENTE)

        Dim where As String = ""

        If filtroData <> Nothing Then
            where = BuildFiltros(inovarRecorrenteBD + "." + InovarRecorrenteDAL.DAL.Matricula.ModifiedOnColumn.QualifiedName, inovarRecorrenteBD + "." + InovarRecorrenteDAL.DAL.Turma.ModifiedOnColumn.QualifiedName, filtroData)
        End If

        Dim sqlText = EmbeddedResourceLoader.LoadEmbeddedText("Unicard_Recorrente.sql").FormatWith(SQL.GetBdName(BdItem.IGEFE), SQL.GetBdName(BdItem.OG), inovarRecorrenteBD, AnoLetivo, where)

        Dim data As DataTable = Q(BdItem.INOVAR_RECORRENTE, sqlText, EmptyParam)

        ' Keeps one row per Processo. Because the walk runs from the end, the last row in query
        ' order wins; for example, rows at indexes 0 and 3 with Processo 55 leave only index 3. A
        ' missing Processo becomes 0, so all such rows collapse to one.
        Dim processos As New List(Of Integer)
        For index = data.Rows.Count - 1 To 0 Step -1

            Dim row = data.Rows(index)
            Dim processo As Integer = DataRows.Try(row, "Processo", 0)
            If processos.Contains(processo) Then
                data.Rows.RemoveAt(index)

            Else
                processos.Add(processo)
            End If

        Next
        Return data
    End Function

    Private Function DaAlunosEFA(Optional ByVal filtroData As Date = Nothing) As DataTable
        Dim inovarEFAbd As String = SQL.GetBdName(BdItem.INOVAR_EFA)

        Dim where As String = ""

        If filtroData <> Nothing Then
            ' The column is written as a literal path rather than taken from a DAL type, and only
            ' the enrollment and identity dates are filtered.
            where = BuildFiltros(inovarEFAbd & ".dbo.EFA_Matricula.ModifiedOn", filtroData)
        End If

        Dim sqlText As String = EmbeddedResourceLoader.LoadEmbeddedText("Unicard_EFA.sql").FormatWith(SQL.GetBdName(BdItem.IGEFE), SQL.GetBdName(BdItem.OG), SQL.GetBdName(BdItem.INOVAR_EFA), AnoLetivo, where)

        Return Q(BdItem.INOVAR_EFA, sqlText, EmptyParam)
    End Function

    ''' <summary>
    ''' Lists the year's enrollments with situation 2 or 3 from the regular track, plus the
    ''' professional and recurrent tracks when enabled; TemEFA is not consulted. The optional tracks
    ''' reach the enrollment through curricular offer, shift and enrollment line, and they use
    ''' different column names for the date and situation.
    ''' </summary>
    Public Function GetSaidas() As List(Of AlunoSaida)
        Dim data As DataTable = Q(BdItem.INOVAR, "select distinct NumeroProcesso, NFiscal, OutroDocIdent, DataSituacaoDaMatricula, FK_SituacaoDaMatricula from M_Turma join M_Matricula on PK_Turma = FK_Turma join " & SQL.GetBdName(BdItem.IGEFE) & ".dbo.I_IdentAluno on FK_Aluno = PK_IdentAluno where AnoLectivo = @AnoLetivo and FK_SituacaoDaMatricula in (2, 3)",
                    Parameter("AnoLetivo", AnoLetivo))

        Dim alunos As New List(Of AlunoSaida)

        For Each row As DataRow In data.Rows
            alunos.Add(New AlunoSaida With {.Processo = DataRows.Try(row, "NumeroProcesso", 0), .NIF = DataRows.Try(row, "NFiscal", 0), .BI = DataRows.Try(row, "OutroDocIdent"), .DataSaida = DataRows.Try(Of DateTime)(row, "DataSituacaoDaMatricula"), .Situacao = DataRows.Try(row, "FK_SituacaoDaMatricula", 0)})
        Next

        If TemProfissional Then
            data = Q(BdItem.INOVAR_PROFISSIONAL, "select distinct NumeroProcesso, NFiscal, OutroDocIdent, DataSituacao, FK_SituacaoMatricula from M_Turma join m_ofertacurricular on PK_Turma = FK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno join M_Matricula on FK_Matricula = PK_Matricula join " & SQL.GetBdName(BdItem.IGEFE) & ".dbo.I_IdentAluno on FK_Aluno = PK_IdentAluno where AnoLectivo = @AnoLetivo and FK_SituacaoMatricula in (2, 3)",
                    Parameter("AnoLetivo", AnoLetivo))

            For Each row As DataRow In data.Rows
                alunos.Add(New AlunoSaida With {.Processo = DataRows.Try(row, "NumeroProcesso", 0), .NIF = DataRows.Try(row, "NFiscal", 0), .BI = DataRows.Try(row, "OutroDocIdent"), .DataSaida = DataRows.Try(Of DateTime)(row, "DataSituacao"), .Situacao = DataRows.Try(row, "FK_SituacaoMatricula", 0)})
            Next
        End If

        If TemRecorrente Then
            data = Q(BdItem.INOVAR_RECORRENTE, "select distinct NumeroProcesso, NFiscal, OutroDocIdent, DataSituacao, FK_SituacaoMatricula from M_Turma join m_ofertacurricular on PK_Turma = FK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno join M_Matricula on FK_Matricula = PK_Matricula join " & SQL.GetBdName(BdItem.IGEFE) & ".dbo.I_IdentAluno on FK_Aluno = PK_IdentAluno where AnoLectivo = @AnoLetivo and FK_SituacaoMatricula in (2, 3)",
                    Parameter("AnoLetivo", AnoLetivo))
            For Each row As DataRow In data.Rows
                alunos.Add(New AlunoSaida With {.Processo = DataRows.Try(row, "NumeroProcesso", 0), .NIF = DataRows.Try(row, "NFiscal", 0), .BI = DataRows.Try(row, "OutroDocIdent"), .DataSaida = DataRows.Try(Of DateTime)(row, "DataSituacao"), .Situacao = DataRows.Try(row, "FK_SituacaoMatricula", 0)})
            Next

        End If

        Return alunos
    End Function


    ''' <summary>
    ''' Returns the distinct names of AEC-flagged disciplines on enrollment lines with situation 1
    ''' for the given enrollment. It returns an empty list when there are none, and a null name
    ''' becomes an empty string.
    ''' </summary>
    Public Function GetDisciplinasAECDoAluno(idMatricula As Integer) As List(Of String)

        Dim sql = "SELECT DISTINCT C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso FROM C_MatrizCurricular INNER JOIN C_Disciplina ON C_MatrizCurricular.Fk_Disciplina = C_Disciplina.Pk_Disciplina INNER JOIN M_OfertaCurricular ON C_MatrizCurricular.Pk_MatrizCurricular = M_OfertaCurricular.Fk_MatrizCurricular INNER JOIN M_OfertaTurno ON M_OfertaCurricular.Pk_OfertaCurricular = M_OfertaTurno.Fk_OfertaCurricular INNER JOIN M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula WHERE M_Matricula.PK_Matricula = @idMatricula AND M_LinhaMatricula.FK_SituacaoMatricula = 1 "
        Dim sqlAEC = sql + " AND ISNULL(C_MatrizCurricular.DisciplinaAEC, 0) = 1 "


        Dim data As DataTable = Q(BdItem.INOVAR, sqlAEC, Parameter("idMatricula", idMatricula))

        Dim disciplinas As New List(Of String)
        If data Is Nothing OrElse data.Rows.Count = 0 Then
            Return disciplinas
        End If

        For Each row As DataRow In data.Rows
            Dim disciplina As String = DataRows.Try(Of String)(row, "NomeExtenso", "")
            disciplinas.Add(disciplina)
        Next

        Return disciplinas
    End Function

    ''' <summary>
    ''' Student ids with an active process for the year that has a decided measure in category 3.
    ''' DaAlunos uses them to set MedidasAdicionais.
    ''' </summary>
    Private Function GetIdsAlunosDL54(anoLetivo As Integer) As List(Of Integer)
        Dim sql = "Select distinct p.IdAluno " &
                    "From dl54_ProcessoMedidas pm " &
                    "join DL54_Processo p on p.Id = pm.IdProcesso " &
                        " Join DL54_Medida m on m.Id = pm.IdMedida " &
                    " where p.ativo= 1 and p.AnoLetivo = @anoLetivo and IdCategoria = 3 and decidida = 1 "
        Dim data As DataTable = Q(BdItem.IGEFE, sql, Parameter("anoLetivo", anoLetivo))

        Return data.ColumnAsList(Of Integer)()

    End Function

    ''' <summary>
    ''' Concatenates the id lists of the enabled tracks, and Distinct drops students enrolled in
    ''' more than one track.
    ''' </summary>
    Public Function DaIdsAlunos() As List(Of Integer)

        Dim result As List(Of Integer) = DaIdsFromFile("Unicard_IDs_PreCicloUm.sql", BdItem.INOVAR)
        If TemProfissional Then
            result.AddRange(DaIdsFromFile("Unicard_IDs_Profissional.sql", BdItem.INOVAR_PROFISSIONAL))
        End If
        If TemRecorrente Then
            result.AddRange(DaIdsFromFile("Unicard_IDs_Recorrente.sql", BdItem.INOVAR_RECORRENTE))
        End If
        If TemEFA Then
            result.AddRange(DaIdsFromFile("Unicard_IDs_EFA.sql", BdItem.INOVAR_EFA))
        End If

        Return result.Distinct.ToList

    End Function

    ''' <summary>
    ''' These id scripts take only three placeholders, in this order: identity database, track
    ''' database, school year. Unlike the data scripts, they have no OG database or WHERE fragment.
    ''' </summary>
    Private Function DaIdsFromFile(fileName As String, bd As BdItem) As List(Of Integer)
        Dim sqlText = EmbeddedResourceLoader.LoadEmbeddedText(fileName).FormatWith(SQL.GetBdName(BdItem.IGEFE), SQL.GetBdName(bd), AnoLetivo)
        Dim dt As DataTable = Q(bd, sqlText, EmptyParam)
        Return dt.ColumnAsList(Of Integer)()
    End Function

    ''' <summary>
    ''' One row of GetSaidas output. NIF and Processo fall back to 0 when the source value is
    ''' missing.
    ''' </summary>
    Public Class AlunoSaida
        Public Property Processo As Integer
        Public Property NIF As Integer
        Public Property BI As String
        Public Property DataSaida As Date
        Public Property Situacao As String
    End Class



End Class
