' Lists lesson summaries that were changed after they were created, as log entries filtered by
' date range, teacher, subject, year and class. GetLog resolves teacher logins first and builds
' one shared filter fragment and parameter array. It then runs the same query shape against the
' regular database and, when the query reports the professional subsystem, against the
' professional one. Rows from both go through MapearResultados into one list. Each DTOLog builds
' its labelled fields once, on the first GetCampos call, and both text formats are produced from
' those cached fields.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports InovarDal
Imports ServiceStack.Text
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico.Log
    Friend Class SumariosAlterados
        Implements ILogType

        Friend Class DTO
            Public Property OSumario As New Sumario
            Public Property ATurma As New Turma
            Public Property ADisciplina As New Disciplina

            Public Class Sumario
                Public Property DescricaoSumario As String
                Public Property DataSumario As Date
                Public Property HoraInicio As String
                Public Property HoraTermo As String
                Public Property DataCriacaoSumario As Date
                Public Property CriadoPor As String
                Public Property DataAlteracao As Date
                Public Property AlteradoPor As String
            End Class

            Public Class Turma
                Public Property DesignacaoTurma As String
            End Class

            Public Class Disciplina
                Public Property NomeDisciplina As String
            End Class

        End Class

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.AlteracaoSumarioProfessor
            End Get
        End Property

        Public ReadOnly Property Filters() As API.Filtro()
            Get
                Return New API.Filtro() {API.Filtro.IntervaloDatas, API.Filtro.NomeProfessor, API.Filtro.Disciplina,
                                         API.Filtro.AnoTurma, API.Filtro.Turma}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As Generic.IEnumerable(Of I) Implements ILogType.GetLog
            Dim logs = New List(Of I)

            Dim sUtil = New UtilService()

            ' Stays Nothing when no teacher name is given; BuildFiltros concatenates it only under
            ' the same condition.
            Dim loginsIn As String = Nothing
            If Not query.NomeProfessor.NullOrEmpty() Then
                loginsIn = ObterLoginsParaProfessor(query.NomeProfessor)
            End If


            Dim filtros = BuildFiltros(query, sUtil, loginsIn)

            ' Every parameter is always passed, even when its clause is absent from the SQL, and
            ' an empty filter value becomes "%%". A date is replaced by EmptyParam when its year
            ' does not exceed the code's floor.
            Dim paramz = {
                SQL.Parameter("Disciplina", "%" & query.Disciplina.ToUpper() & "%"),
                SQL.Parameter("AnoTurma", "%" & query.AnoTurma & "%"),
                SQL.Parameter("Turma", "%" & query.Turma.ToUpper() & "%"),
                If(query.DataDe.Year > 1900, SQL.Parameter("DataDe", query.DataDe.Date), SQL.EmptyParam),
                If(query.DataAte.Year > 1900, SQL.Parameter("DataAte", query.DataAte.Date), SQL.EmptyParam)
            }.ToArray()

            ' REGULAR (D_NomeAnoEscolar está no IDENT)
            Dim queryReg = BuildQuery("HoraTermo", True, filtros)
            ' The regular query uses the HoraTermo column and reaches D_NomeAnoEscolar across
            ' databases.
            Dim dtReg = SQL.Q(BdItem.Current, queryReg, SQL.EmptyParam, paramz)
            MapearResultados(dtReg, logs, "")

            If query.TemProfissional Then
                ' The professional table's HoraFim column is aliased to HoraTermo, so both result
                ' sets map the same way.
                Dim queryProf = BuildQuery("HoraFim", False, filtros)
                Dim dtProf = SQL.Q(BdItem.IdentRecorrente, queryProf, SQL.EmptyParam, paramz)
                ' The "(PROF) " prefix on the class designation is what separates professional
                ' rows in the merged list.
                MapearResultados(dtProf, logs, "(PROF) ")
            End If

            Return logs
        End Function

        ''' <summary>
        ''' Collects logins, from the AdminLocal database, of users linked to any teacher whose
        ''' uppercased name contains the search text. Blank logins are dropped, and the rest are
        ''' handed to BuildIN to form the IN list used in BuildFiltros.
        ''' </summary>
        Private Shared Function ObterLoginsParaProfessor(nomeProfessor As String) As String
            Dim db = SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident
            Dim q = "SELECT u.Login FROM Utilizador u " &
                    "JOIN " & db &
                    ".dbo.D_LigacaoUtilizadorProfessor lig ON lig.FK_Utilizador = u.PK_Utilizador " &
                    "JOIN " & db &
                    ".dbo.D_Professor p ON p.PK_Professor = lig.FK_Professor " &
                    "WHERE UPPER(CONVERT(varchar(200), p.Nome)) LIKE @NomeProfessor"

            Dim users = SQL.Q(BdItem.AdminLocal, q, SQL.Parameter("NomeProfessor", "%" & nomeProfessor.ToUpper() & "%")) _
                       .AsEnumerable() _
                       .Select(Function(r) r.Try(Of String)("Login", "")) _
                       .Where(Function(l) l <> "") _
                       .ToList()

            Return UtilService.BuildIN(users)
        End Function

        ''' <summary>
        ''' Each non-empty filter adds an AND clause using the aliases s, d and t and the
        ''' D_NomeAnoEscolar table defined in BuildQuery. Parameter names here must match those
        ''' GetLog supplies.
        ''' </summary>
        Private Shared Function BuildFiltros(query As API.Data, sUtil As UtilService, loginsIn As String) As String
            Dim filtros = ""

            If Not query.NomeProfessor.NullOrEmpty Then
                ' ModifiedBy may hold a login followed by a space and more text, so only the part
                ' before the first space is compared. For example, "abc xyz" compares as "abc",
                ' and "abc" with no space is used whole.
                filtros &= " AND LEFT(s.ModifiedBy, CASE WHEN CHARINDEX(' ', s.ModifiedBy) > 0 " &
                      "THEN CHARINDEX(' ', s.ModifiedBy) - 1 ELSE LEN(s.ModifiedBy) END) IN " &
                      loginsIn & " "
            End If

            If Not query.Disciplina.NullOrEmpty() Then
                filtros &= " AND (UPPER(d.NomeExtenso) LIKE @Disciplina) "
            End If
            If Not query.AnoTurma.NullOrEmpty() Then
                filtros &= " AND (D_NomeAnoEscolar.Designacao LIKE @AnoTurma) "
            End If
            If Not query.Turma.NullOrEmpty() Then
                filtros &= " AND (UPPER(t.Designacao) LIKE @Turma) "
            End If
            ' The date clause is added only when both ends are set; a single set date filters
            ' nothing.
            If query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 Then
                filtros &= " AND (" & sUtil.SQLIsBetweenParam("s.ModifiedOn", "DataDe", "DataAte") & ") "
            End If

            Return filtros
        End Function

        Private Shared Function BuildQuery(horaTermoCol As String, isRegular As Boolean, filtros As String) As String
            Dim db = SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident

            Dim query = ""
            ' TOP(100) caps only the unfiltered query; with any filter, all matching rows are
            ' returned.
            If filtros = "" Then
                query = "SELECT TOP(100) "
            Else
                query = "SELECT "
            End If

            query &= "s.DataSumario, s.HoraInicio, s." & horaTermoCol & " AS HoraTermo, s.CreatedOn, s.CreatedBy, "
            ' The CASE subtracts 4 from FK_Ano and appends "º " and the trimmed designation, so
            ' FK_Ano 9 with " A " gives "5º A". If either column is null, the raw designation is
            ' used.
            query &= "s.ModifiedOn, s.ModifiedBy, d.NomeExtenso, p.Nome, s.DescricaoSumario, t.Designacao, " &
                     "D_NomeAnoEscolar.Designacao AS Ano, " &
                     "CASE WHEN t.FK_Ano IS NOT NULL AND t.Designacao IS NOT NULL " &
                     "  THEN CAST(t.FK_Ano - 4 AS VARCHAR(10)) + 'º ' + LTRIM(RTRIM(t.Designacao)) " &
                     "  ELSE t.Designacao END AS DesignacaoTurmaCompleta "
            query &= "FROM P_ProfessorSumario s " &
                     "JOIN C_Disciplina d ON s.FK_Disciplina = d.PK_Disciplina " &
                     "JOIN M_Turma t ON s.FK_Turma = t.PK_Turma "

            ' In the regular database this table is qualified with the Ident database name, while
            ' the professional query joins a local table of the same name.
            If isRegular Then
                query &= "LEFT JOIN " & db & ".dbo.D_NomeAnoEscolar ON t.FK_Ano = " & db &
                         ".dbo.D_NomeAnoEscolar.PK_NomeAnoEscolar "
            Else
                query &= "LEFT JOIN D_NomeAnoEscolar ON t.FK_Ano = D_NomeAnoEscolar.PK_NomeAnoEscolar "
            End If

            query &= "LEFT JOIN " & db & ".dbo.D_Professor AS p ON s.FK_Professor = p.PK_Professor "
            ' Only summaries whose modification time is later than their creation time count as
            ' changes.
            query &= "WHERE s.ModifiedOn IS NOT NULL AND s.ModifiedOn > s.CreatedOn "
            query &= filtros
            query &= " ORDER BY s.ModifiedOn DESC"

            Return query
        End Function

        Private Shared Sub MapearResultados(dt As DataTable, result As List(Of I), prefixoTurma As String)
            Dim minDate As New DateTime(1900, 1, 1, 0, 0, 0)
            For Each row As DataRow In dt.Rows
                Dim modifiedBy = row.Try("ModifiedBy", "")
                ' Whatever follows the returned login in ModifiedBy is trimmed and kept as the IP;
                ' if nothing follows, the IP is empty.
                Dim modifyingUserLogin = UtilService.GetBySubSonicWithNoIP(modifiedBy)
                Dim modifyingUserIP As String
                If modifyingUserLogin.Length < modifiedBy.Length Then
                    modifyingUserIP = modifiedBy.Substring(modifyingUserLogin.Length).Trim()
                Else
                    modifyingUserIP = ""
                End If

                Dim creatingUserLogin = UtilService.GetBySubSonicWithNoIP(row.Try("CreatedBy", ""))

                ' The entry's CreatedBy and CreatedOn hold the modifying user and modification
                ' time. The summary's own creation data go into the Sumario part.
                Dim l = New DTOLog() With {
                        .CreatedBy = modifyingUserLogin,
                        .CreatedOn = row.Try("ModifiedOn", minDate),
                        .IP = modifyingUserIP
                    }

                l.Data.OSumario = New DTO.Sumario() With {
                        .DescricaoSumario = row.Try("DescricaoSumario", ""),
                        .HoraInicio = row.Try("HoraInicio", ""),
                        .HoraTermo = row.Try("HoraTermo", ""),
                        .DataSumario = row.Try("DataSumario", minDate).Date,
                        .DataCriacaoSumario = row.Try("CreatedOn", minDate),
                        .CriadoPor = creatingUserLogin,
                        .DataAlteracao = row.Try("ModifiedOn", minDate),
                        .AlteradoPor = modifyingUserLogin
                    }

                l.Data.ATurma = New DTO.Turma() With {.DesignacaoTurma = prefixoTurma & row.Try("DesignacaoTurmaCompleta", "")}
                l.Data.ADisciplina = New DTO.Disciplina() With {.NomeDisciplina = row.Try("NomeExtenso", "")}
                result.Add(l)
            Next
        End Sub

        Public Class DTOLog
            Implements I
            Implements ILogExport

            Private _createdBy As String
            Private _createdOn As Date
            Private _ip As String
            Private ReadOnly _data As New DTO()

            Friend ReadOnly Property Data() As DTO
                Get
                    Return _data
                End Get
            End Property

            Property CreatedBy() As String Implements I.CreatedBy
                Get
                    Return _createdBy
                End Get
                Set(ByVal value As String)
                    _createdBy = value
                End Set
            End Property

            Property CreatedOn() As Date Implements I.CreatedOn
                Get
                    Return _createdOn
                End Get
                Set(ByVal value As Date)
                    _createdOn = value
                End Set
            End Property

            Public Function FriendlyID() As String Implements I.FriendlyID
                ' Both text formats read the same cached fields; only the separator and the
                ' numeric argument differ from PrettyPrint.
                Return API.CamposToString(GetCampos(), ", ", 100)
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return API.CamposToString(GetCampos(), vbNewLine, 0)
            End Function

            ''' <summary>
            ''' Cache filled by GetCampos on first use.
            ''' </summary>
            Private _campos As LogCampo()

            Public Property IP As String Implements I.IP
                Get
                    Return _ip
                End Get
                Set(value As String)
                    _ip = value
                End Set
            End Property

            Public Function GetCampos() As LogCampo() Implements ILogExport.GetCampos
                ' Once built, the fields are never rebuilt, so changes to Data after the first
                ' call do not show in any output.
                If _campos IsNot Nothing Then
                    Return _campos
                End If

                ' The ten fields are listed in display order. The summary and creation dates are
                ' formatted as day only, and the last modification date includes the time.
                _campos = {
                    New LogCampo("Turma", _data.ATurma.DesignacaoTurma),
                    New LogCampo("Disciplina", _data.ADisciplina.NomeDisciplina),
                    New LogCampo("Data do Sumário", _data.OSumario.DataSumario.To_ddmmyyyy_ZeroPadded()),
                    New LogCampo("Início", _data.OSumario.HoraInicio),
                    New LogCampo("Termo", _data.OSumario.HoraTermo),
                    New LogCampo("Data de criação do Sumário", _data.OSumario.DataCriacaoSumario.To_ddmmyyyy_ZeroPadded()),
                    New LogCampo("Sumário criado por", _data.OSumario.CriadoPor),
                    New LogCampo("Data da última alteração do Sumário", _data.OSumario.DataAlteracao.To_ddmmyyyyhhmmss()),
                    New LogCampo("Última alteração do Sumário realizada por", _data.OSumario.AlteradoPor),
                    New LogCampo("Texto", _data.OSumario.DescricaoSumario)}

                Return _campos
            End Function
        End Class
    End Class
End Namespace
