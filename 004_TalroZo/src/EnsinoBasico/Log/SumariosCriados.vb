' Builds the log of created lesson summaries by querying the basic-education database and, when
' the query asks for it, the professional database. Each result row becomes a DTOLog entry. GetLog
' turns the optional filters in query into AND conditions with named parameters; if no filter is
' set, the result is capped at TOP(100). Each DTOLog holds a nested DTO with professor, summary,
' class and subject parts, which GetLog fills from the row. FriendlyID flattens those parts into
' one comma-joined line and PrettyPrint dumps them. Rows from both databases go into one list.
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text

Namespace EnsinoBasico.Log
Class SumariosCriados
    Implements ILogType

    ''' <summary>
    ''' Identifies this class as the supplier of the summary-creation log kind.
    ''' </summary>
    Public ReadOnly Property LogType() As API.Tipo
        Get
            Return API.Tipo.CriacaoSumario
        End Get
    End Property

    ''' <summary>
    ''' Lists the five filters GetLog honours. Each corresponds to a condition appended to
    ''' cmdSQLWhere below.
    ''' </summary>
    Public ReadOnly Property Filters() As API.Filtro()
        Get
            Return {API.Filtro.IntervaloDatas, API.Filtro.NomeProfessor, API.Filtro.Disciplina, API.Filtro.AnoTurma, API.Filtro.Turma}
        End Get
    End Property

    Function GetLog(ByVal query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim listaFinal As New List(Of I)
        Dim serviceLog As LogService = New LogService("", "")

        '''ENSINO BASICO
        Dim cmdSQLText As String = ""
        ' Stays empty when no filter applies. Its emptiness later chooses both the TOP(100) cap
        ' and whether a WHERE clause is appended.
        Dim cmdSQLWhere As String = ""
        Dim utilservice As New GLOBAL_.UtilService
        Dim dt As DataTable
        ' The CI_AI collation makes this LIKE ignore case and accents, so the professor-name
        ' parameter does not need uppercasing.
        If Not query.NomeProfessor.NullOrEmpty() Then cmdSQLWhere &= " AND (UPPER(CONVERT(varchar(200), P.Nome) COLLATE Cyrillic_General_CI_AI) LIKE @NomeProfessor) "
        If Not query.Disciplina.NullOrEmpty() Then cmdSQLWhere &= " AND (UPPER(C_Disciplina.NomeExtenso) LIKE @Disciplina) "
        If Not query.AnoTurma.NullOrEmpty() Then cmdSQLWhere &= " AND (D_NomeAnoEscolar.Designacao LIKE @AnoTurma) "
        If Not query.Turma.NullOrEmpty() Then cmdSQLWhere &= " AND (UPPER(M_Turma.Designacao) LIKE @Turma) "
        ' The date range is added only when both bounds are past year 1900. If DataAte is left at
        ' its default year 1, no date condition is added even when DataDe is set.
        If query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 Then cmdSQLWhere &= " AND (" & utilservice.SQLIsBetweenParam("P_ProfessorSumario.DataSumario", "DataDe", "DataAte") & ") "

        ' With no filter the query would return every summary, so TOP(100) bounds the result. Any
        ' filter removes the cap.
        If (cmdSQLWhere = "") Then
            cmdSQLText = "SELECT TOP(100) P_ProfessorSumario.DataSumario, P_ProfessorSumario.NumeroSumario, P_ProfessorSumario.DescricaoSumario AS Descricao, P_ProfessorSumario.CreatedBy, "
        Else
            cmdSQLText = "SELECT P_ProfessorSumario.DataSumario, P_ProfessorSumario.NumeroSumario, P_ProfessorSumario.DescricaoSumario AS Descricao, P_ProfessorSumario.CreatedBy, "
        End If
        cmdSQLText += "P_ProfessorSumario.HoraInicio, P_ProfessorSumario.HoraTermo AS HoraFim, P_ProfessorSumario.CreatedOn, P_ProfessorSumario.ModifiedOn, C_Disciplina.NomeExtenso, P.Nome, P_ProfessorSumario.PK_ProfessorSumario, "
        ' A summary with no shift gets Turno 0 through the LEFT JOIN and CASE. FriendlyID prints
        ' that value as "(TT)".
        cmdSQLText += "M_Turma.Designacao, D_NomeAnoEscolar.Designacao AS Ano, P_ProfessorSumario.ModifiedBy, CASE WHEN (M_OfertaTurno.Numero IS NULL) THEN 0 ELSE M_OfertaTurno.Numero END AS Turno "
        cmdSQLText += "FROM P_ProfessorSumario INNER JOIN "
        cmdSQLText += "C_Disciplina ON P_ProfessorSumario.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
        cmdSQLText += "M_Turma ON P_ProfessorSumario.FK_Turma = M_Turma.PK_Turma LEFT OUTER JOIN "
        ' These two tables are reached by a three-part name whose database part is Ident. The LEFT
        ' OUTER JOINs keep summaries whose year or professor is missing, leaving those columns
        ' NULL.
        cmdSQLText += GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident & ".dbo.D_NomeAnoEscolar ON M_Turma.FK_Ano = " & GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident & ".dbo.D_NomeAnoEscolar.PK_NomeAnoEscolar LEFT OUTER JOIN "
        cmdSQLText += GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident & ".dbo.D_Professor AS P ON P_ProfessorSumario.FK_Professor = P.PK_Professor LEFT OUTER JOIN "
        cmdSQLText += "M_OfertaTurno ON P_ProfessorSumario.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno "

        If (cmdSQLWhere <> "") Then
            ' The always-true PK > 0 test lets every filter fragment begin with " AND ".
            cmdSQLText += "WHERE (P_ProfessorSumario.PK_ProfessorSumario > 0) " & cmdSQLWhere
        End If

        ' All four LIKE parameters are bound on every call, wrapped in %, even when their
        ' condition was not added. Disciplina and Turma are uppercased to match the UPPER()
        ' columns, so Turma "7a" becomes "%7A%". A date at or before year 1900 is replaced by
        ' SQL.EmptyParam.
        dt = SQL.Q(BdItem.GalmelioDados, cmdSQLText,
                                    SQL.Parameter("NomeProfessor", "%" & query.NomeProfessor & "%"),
                                    SQL.Parameter("Disciplina", "%" & query.Disciplina.ToUpper() & "%"),
                                    SQL.Parameter("AnoTurma", "%" & query.AnoTurma & "%"),
                                    SQL.Parameter("Turma", "%" & query.Turma.ToUpper() & "%"),
                                    If(query.DataDe.Year > 1900, SQL.Parameter("DataDe", query.DataDe.Date), SQL.EmptyParam),
                                    If(query.DataAte.Year > 1900, SQL.Parameter("DataAte", query.DataAte.Date), SQL.EmptyParam)
                                   )

        For Each dr As DataRow In dt.Rows
            ' Normalises CreatedBy. Dots become spaces and hyphens are removed, then the text is
            ' split on spaces. For example, "ab.cd-1" becomes "ab cd1", which splits into "ab" and
            ' "cd1".
            Dim words As List(Of String) = Split(Replace(Replace(dr.Try("CreatedBy", ""), ".", " "), "-", ""), " ").ToList
            ' Drops every word containing a digit. In the example, "cd1" is dropped and
            ' newCreatedBy becomes "ab".
            words.RemoveAll(Function(x) x.ContainsAny((New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}).ToList()))
            Dim newCreatedBy As String = String.Join(" ", words)

            'Read GALMELIO
            Dim oDTOLog As New DTOLog With {
                .CreatedBy = newCreatedBy,
                .CreatedOn = dr.Try("CreatedOn", New Date(1900, 1, 1, 0, 0, 0)),
                .IP = ""
            }
            ' The query selects no professor IDs or substitute data, so those fields are fixed at
            ' 0 or "". FriendlyID still prints the substitute label with an empty name.
            oDTOLog.Data.OProfessor = New DTO.Professor With {
                 .IdProfessor = 0,
                 .NomeProfessor = dr.Try("Nome", ""),
                 .IdProfessorQueFoiSubstituido = 0,
                 .NomeProfessorQueFoiSubstituido = ""
            }
            ' HoraTermo comes from the HoraFim alias. DataGravacao and ModifiedOn both take
            ' ModifiedOn. DataSumario is cut to its date part. The year-1900 values are the
            ' fallbacks used when a column is absent.
            oDTOLog.Data.OSumario = New DTO.Sumario With {
                .DescricaoSumario = dr.Try("Descricao", ""),
                .HoraInicio = dr.Try("HoraInicio", ""),
                .HoraTermo = dr.Try("HoraFim", ""),
                .SumarioAulasConjuntas = "",
                .DataSumario = dr.Try("DataSumario", New Date(1900, 1, 1)).Date,
                .DataGravacao = dr.Try("ModifiedOn", New Date(1900, 1, 1, 0, 0, 0)),
                .CreatedBy = newCreatedBy,
                .CreatedOn = dr.Try("CreatedOn", New Date(1900, 1, 1, 0, 0, 0)),
                .ModifiedBy = dr.Try("ModifiedBy", ""),
                .ModifiedOn = dr.Try("ModifiedOn", New Date(1900, 1, 1, 0, 0, 0))
            }
            ' Combines year and class designation. With Ano "7º" and Designacao "B", the result is
            ' "7º - B".
            oDTOLog.Data.ATurma = New DTO.Turma With {
                .IdTurma = 0,
                .TempoLectivoTurma = 0,
                .DesignacaoTurma = dr.Try("Ano", "") & " - " & dr.Try("Designacao", "")
            }
            ' Basic-education rows carry no module, so Modulo stays empty.
            oDTOLog.Data.ADisciplina = New DTO.Disciplina With {
                .IdDisciplina = 0,
                .NomeDisciplina = dr.Try("NomeExtenso", ""),
                .MateriaDaDisciplina = False,
                .IdDisciplinaQueFoiSubstituida = 0,
                .TurnoDiscSubstituida = 0,
                .TurnoDisciplina = dr.Try("Turno", 0),
                .Modulo = ""
            }

            listaFinal.Add(oDTOLog)

        Next

        ''''PROFISSIONAL

        ' Se não tem profissional sai
        If (query.TemProfissional) Then
            ' The professional pass reuses the same variables, so both are reset before the
            ' filters are rebuilt with the same rules.
            cmdSQLText = ""
            cmdSQLWhere = ""
            If Not query.NomeProfessor.NullOrEmpty() Then cmdSQLWhere &= " AND (UPPER(CONVERT(varchar(200), P.Nome) COLLATE Cyrillic_General_CI_AI) LIKE @NomeProfessor) "
            If Not query.Disciplina.NullOrEmpty() Then cmdSQLWhere &= " AND (UPPER(C_Disciplina.NomeExtenso) LIKE @Disciplina) "
            If Not query.AnoTurma.NullOrEmpty() Then cmdSQLWhere &= " AND (D_NomeAnoEscolar.Designacao LIKE @AnoTurma) "
            If Not query.Turma.NullOrEmpty() Then cmdSQLWhere &= " AND (UPPER(M_Turma.Designacao) LIKE @Turma) "
            If query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 Then cmdSQLWhere &= " AND (" & utilservice.SQLIsBetweenParam("P_ProfessorSumario.DataSumario", "DataDe", "DataAte") & ") "

            If (cmdSQLWhere = "") Then
                cmdSQLText = "SELECT TOP(100) P_ProfessorSumario.DataSumario, P_ProfessorSumario.NumeroSumario, P_ProfessorSumario.DescricaoSumario AS Descricao, P_ProfessorSumario.CreatedBy, "
            Else
                cmdSQLText = "SELECT P_ProfessorSumario.DataSumario, P_ProfessorSumario.NumeroSumario, P_ProfessorSumario.DescricaoSumario AS Descricao, P_ProfessorSumario.CreatedBy, "
            End If
            ' Unlike the basic query, HoraFim is a real column here, and the module code and
            ' designation are also selected (aliased NomeM).
            cmdSQLText += "P_ProfessorSumario.HoraInicio, P_ProfessorSumario.HoraFim, P_ProfessorSumario.CreatedOn, P_ProfessorSumario.ModifiedOn, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao AS NomeM, "
            cmdSQLText += "M_Turma.Designacao, D_NomeAnoEscolar.Designacao AS Ano, P_ProfessorSumario.ModifiedBy, "
            cmdSQLText += "C_Disciplina.NomeExtenso, P.Nome, P_ProfessorSumario.PK_ProfessorSumario, CASE WHEN (M_OfertaTurno.Numero IS NULL) THEN 0 ELSE M_OfertaTurno.Numero END AS Turno, "
            ' Derives a user id from CreatedBy. When it contains '#', the text before the first
            ' '#' is cast to INT if ISNUMERIC accepts it. For example, "42#x" gives 42, while
            ' "ab#x" or text without '#' gives 0.
            cmdSQLText += "case when (charindex('#', P_ProfessorSumario.createdby) > 0) then "
            cmdSQLText += "case when ISNUMERIC( LEFT(P_ProfessorSumario.CreatedBy,charindex('#', P_ProfessorSumario.createdby) - 1)) <> 0 then CAST(LEFT(P_ProfessorSumario.CreatedBy,charindex('#', P_ProfessorSumario.createdby) - 1) AS INT) else 0 end "
            cmdSQLText += "else 0 end as IdUtilizadorSumarioCriado "
            ' This FROM clause uses a nested join. P_ProfessorSumario is joined to C_Disciplina
            ' and M_Turma, and that group joins M_DistribuicaoModulo through
            ' FK_DistribuicaoModulo. Because every join up to D_NomeAnoEscolar is INNER, only
            ' summaries with a module distribution, module, subject, class and year appear.
            cmdSQLText += "FROM C_ModuloCurricular INNER JOIN "
            cmdSQLText += "M_DistribuicaoModulo ON C_ModuloCurricular.PK_ModuloCurricular = M_DistribuicaoModulo.FK_ModuloCurricular INNER JOIN "
            cmdSQLText += "P_ProfessorSumario INNER JOIN "
            cmdSQLText += "C_Disciplina ON P_ProfessorSumario.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
            cmdSQLText += "M_Turma ON P_ProfessorSumario.FK_Turma = M_Turma.PK_Turma ON "
            cmdSQLText += "M_DistribuicaoModulo.PK_DistribuicaoModulo = P_ProfessorSumario.FK_DistribuicaoModulo INNER JOIN "
            cmdSQLText += "D_NomeAnoEscolar ON M_Turma.FK_Ano = D_NomeAnoEscolar.PK_NomeAnoEscolar LEFT OUTER JOIN "
            cmdSQLText += GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident & ".dbo.D_Professor AS P ON P_ProfessorSumario.FK_Professor = P.PK_Professor LEFT OUTER JOIN "
            cmdSQLText += "M_OfertaTurno ON P_ProfessorSumario.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno "
            If (cmdSQLWhere <> "") Then
                cmdSQLText += "WHERE (P_ProfessorSumario.PK_ProfessorSumario > 0) " & cmdSQLWhere
            End If

            ' Runs against the professional database with the same parameter set and the same
            ' binding rules as the basic query.
            dt = SQL.Q(BdItem.GalmelioProfissional, cmdSQLText,
                                        SQL.Parameter("NomeProfessor", "%" & query.NomeProfessor & "%"),
                                        SQL.Parameter("Disciplina", "%" & query.Disciplina.ToUpper() & "%"),
                                        SQL.Parameter("AnoTurma", "%" & query.AnoTurma & "%"),
                                        SQL.Parameter("Turma", "%" & query.Turma.ToUpper() & "%"),
                                        If(query.DataDe.Year > 1900, SQL.Parameter("DataDe", query.DataDe.Date), SQL.EmptyParam),
                                        If(query.DataAte.Year > 1900, SQL.Parameter("DataAte", query.DataAte.Date), SQL.EmptyParam)
                                       )
            ' Collects the distinct derived ids, including 0, and resolves their names in one
            ' call. This way each row only needs a dictionary lookup.
            Dim hashNomesUtilizadores As Dictionary(Of Integer, String) = GLOBAL_.UtilizadorService.HashNomesUtilizadores(dt.Distinct(Of Integer)("IdUtilizadorSumarioCriado"))

            For Each dr As DataRow In dt.Rows
                'Read GALMELIO
                Dim createdBy As String = dr.Try("CreatedBy", "")
                Dim idCreatedBy As Integer = dr.Try("IdUtilizadorSumarioCriado", 0)
                ' Keeps the raw CreatedBy when the id is 0 or has no resolved name. Unlike the
                ' basic pass, no digit-stripping is applied here.
                If (idCreatedBy <> 0) Then
                    If (hashNomesUtilizadores.ContainsKey(idCreatedBy)) Then
                        createdBy = hashNomesUtilizadores(idCreatedBy)
                    End If
                End If
                Dim oDTOLog As New DTOLog With {
                    .CreatedBy = createdBy,
                    .CreatedOn = dr.Try("CreatedOn", New Date(1900, 1, 1, 0, 0, 0)),
                    .IP = ""
                }
                oDTOLog.Data.OProfessor = New DTO.Professor With {
                     .IdProfessor = 0,
                     .NomeProfessor = dr.Try("Nome", ""),
                     .IdProfessorQueFoiSubstituido = 0,
                     .NomeProfessorQueFoiSubstituido = ""
                }
                oDTOLog.Data.OSumario = New DTO.Sumario With {
                    .DescricaoSumario = dr.Try("Descricao", ""),
                    .HoraInicio = dr.Try("HoraInicio", ""),
                    .HoraTermo = dr.Try("HoraFim", ""),
                    .SumarioAulasConjuntas = "",
                    .DataSumario = dr.Try("DataSumario", New Date(1900, 1, 1)).Date,
                    .DataGravacao = dr.Try("ModifiedOn", New Date(1900, 1, 1, 0, 0, 0)),
                    .CreatedBy = createdBy,
                    .CreatedOn = dr.Try("CreatedOn", New Date(1900, 1, 1, 0, 0, 0)),
                    .ModifiedBy = dr.Try("ModifiedBy", ""),
                    .ModifiedOn = dr.Try("ModifiedOn", New Date(1900, 1, 1, 0, 0, 0))
                }
                ' The "(PROF) " prefix marks professional rows in the merged list and in
                ' FriendlyID.
                oDTOLog.Data.ATurma = New DTO.Turma With {
                    .IdTurma = 0,
                    .TempoLectivoTurma = 0,
                    .DesignacaoTurma = "(PROF) " & dr.Try("Ano", "") & " - " & dr.Try("Designacao", "")
                }
                ' Builds a module label from the selected code and designation. For example, code
                ' "M3" and name "X" give "Módulo: M3 - X".
                oDTOLog.Data.ADisciplina = New DTO.Disciplina With {
                    .IdDisciplina = 0,
                    .NomeDisciplina = dr.Try("NomeExtenso", ""),
                    .MateriaDaDisciplina = False,
                    .IdDisciplinaQueFoiSubstituida = 0,
                    .TurnoDiscSubstituida = 0,
                    .TurnoDisciplina = dr.Try("Turno", 0),
                    .Modulo = "Módulo: " & dr.Try("Codigo", "") & " - " & dr.Try("NomeM", "")
                }

                listaFinal.Add(oDTOLog)

            Next
        End If

        ' The list holds basic-education rows first, followed by professional rows when
        ' TemProfissional is set.
        Return listaFinal
    End Function

    ''' <summary>
    ''' Groups the four parts of one log entry. Each part is created with New, so none of them is
    ''' Nothing when a DTO is constructed.
    ''' </summary>
    Friend Class DTO
        Public Property OProfessor As New Professor
        Public Property OSumario As New Sumario
        Public Property ATurma As New Turma
        Public Property ADisciplina As New Disciplina

        Public Class Professor
            Public Property IdProfessor As Integer
            Public Property NomeProfessor As String
            Public Property IdProfessorQueFoiSubstituido As Integer
            Public Property NomeProfessorQueFoiSubstituido As String
        End Class

        ''' <summary>
        ''' The CreatedBy, CreatedOn, ModifiedBy and ModifiedOn values that GetLog sets on a Sumario
        ''' come from BaseDTO, since they are not declared here.
        ''' </summary>
        Public Class Sumario
            Inherits BaseDTO

            Public Property DescricaoSumario As String
            Public Property SumarioAulasConjuntas As String
            Public Property DataSumario As Date
            Public Property DataGravacao As Date
            Public Property HoraInicio As String
            Public Property HoraTermo As String
        End Class

        Public Class Turma
            Public Property IdTurma As Integer
            Public Property DesignacaoTurma As String
            Public Property TempoLectivoTurma As Integer
        End Class

        Public Class Disciplina
            Public Property IdDisciplina As Integer
            Public Property NomeDisciplina As String
            Public Property TurnoDisciplina As Integer
            Public Property MateriaDaDisciplina As Boolean
            Public Property IdDisciplinaQueFoiSubstituida As Integer
            Public Property TurnoDiscSubstituida As Integer
            Public Property Modulo As String
        End Class
    End Class

    ''' <summary>
    ''' A single log entry as seen through interface I. GetLog fills CreatedBy, CreatedOn and IP,
    ''' and writes the details into Data.
    ''' </summary>
    Public Class DTOLog : Implements I

        Public Sub New()
        End Sub

        Public Property CreatedBy As String Implements I.CreatedBy
        Public Property CreatedOn As Date Implements I.CreatedOn
        ''' <summary>
        ''' This property is read-only but auto-initialised. GetLog replaces the parts inside it
        ''' rather than the DTO itself.
        ''' </summary>
        Friend ReadOnly Property Data As New DTO
        Public Function FriendlyID() As String Implements I.FriendlyID
            Dim DescricaoSumario As String = ""
            ' Descriptions over 100 characters are cut to the first 100 and followed by " (...)".
            ' Len returns 0 for Nothing, so a missing description takes the Else branch.
            If (Len(Data.OSumario.DescricaoSumario) > 100) Then
                DescricaoSumario = Left(Data.OSumario.DescricaoSumario, 100) & " (...)"
            Else
                DescricaoSumario = (Data.OSumario.DescricaoSumario)
            End If
            Dim strModulo As String = ""
            If (Data.ADisciplina.Modulo <> "") Then
                strModulo = (Data.ADisciplina.Modulo)
            End If
            Dim strTurno As String = ""
            ' Shift 0 prints as "Turno: (TT)" and shift 2 prints as "Turno: 2". A negative shift
            ' leaves strTurno empty.
            If (Data.ADisciplina.TurnoDisciplina >= 0) Then
                strTurno = "Turno: " & If(Data.ADisciplina.TurnoDisciplina = 0, "(TT)", CStr(Data.ADisciplina.TurnoDisciplina))
            End If

            ' Joins ten parts with ", ". An empty strModulo or strTurno still takes a slot, so it
            ' shows up as two separators in a row. DataSumario is converted with Visual Basic's
            ' default Date-to-String conversion.
            Return String.Join(", ",
                                       "Turma: " & Data.ATurma.DesignacaoTurma,
                                       "Disciplina: " & Data.ADisciplina.NomeDisciplina,
                                       strModulo,
                                       strTurno,
                                       "Professor: " & Data.OProfessor.NomeProfessor,
                                       "Professor Substituido: " & Data.OProfessor.NomeProfessorQueFoiSubstituido,
                                       "Data Sumário: " & Data.OSumario.DataSumario,
                                       "Inicio: " & Data.OSumario.HoraInicio,
                                       "Fim: " & Data.OSumario.HoraTermo,
                                       "Sumário: " & DescricaoSumario
                                   )
        End Function

        Public Function PrettyPrint() As String Implements I.PrettyPrint
            ' Dump, from ServiceStack.Text, renders the whole DTO graph as readable text.
            Return Data.Dump
        End Function

        ''' <summary>
        ''' GetLog always sets IP to "" because neither query selects an address.
        ''' </summary>
        Public Property IP As String Implements I.IP
    End Class
End Class
End Namespace
