' Gathers audit entries for deleted lesson summaries from up to two sources and returns them as
' one list of DTOLog items. Log-service entries, read for each type listed for this log kind, are
' expanded by loading the professor, substituted professor, class, school year and discipline by
' key, then kept only if every query filter matches in memory. When the query asks for the
' professional track, a SQL query over the deleted-summary table is filtered in the database and
' its rows are mapped into the same DTO shape, with ids of 0 and dates of 1900-01-01 where the row
' has no value. Each DTOLog owns a nested DTO that FriendlyID flattens into one line and
' PrettyPrint dumps.
Imports i9.Services
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace EnsinoBasico.Log
    Class SumariosApagados
        Implements ILogType

        'Define o tipo de log que é retornado
        Public ReadOnly Property LogType() As API.Tipo
            Get
                Return API.Tipo.ApagaSumario
            End Get
        End Property
        'Define os filtros disponíveis
        Public ReadOnly Property Filters() As API.Filtro()
            Get
                ' Each listed filter maps to query fields that GetLog checks on both paths:
                ' DataDe/DataAte, NomeProfessor, Disciplina, AnoTurma and Turma.
                Return New API.Filtro() {API.Filtro.IntervaloDatas,
                                         API.Filtro.NomeProfessor,
                                         API.Filtro.Disciplina,
                                         API.Filtro.AnoTurma,
                                         API.Filtro.Turma}
            End Get
        End Property

        'Obtem os logs a analisar
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            ' Log-service entries are appended first and professional rows after them; nothing is
            ' sorted, so the result keeps that order.
            Dim logTotal As New List(Of I)

            'CÓDIGO EBA
            Dim ls = New LogService("", "")
            ' ListarTipos expands this log kind into individual types; each type is read
            ' separately and its entries are added one after another.
            For Each tipo In API.ListarTipos(LogType)
                For Each log As LogService.LogItem In ls.GetLogAsSubSonicWithDetails(Of ProfessorSumario)(tipo)

                    ' Items without a stored object are skipped, so the cast below only sees
                    ' non-null values.
                    If log.Obj Is Nothing Then Continue For

                    Dim _ProfessorSumario = DirectCast(log.Obj, ProfessorSumario)
                    Dim toAdd = New DTOLog() With {
                        .CreatedBy = log.CreatedBy,
                        .CreatedOn = log.CreatedOn,
                        .IP = log.IP
                    }

                    ' Names come from these lookups by key, while the ids copied into the DTO are
                    ' the raw keys stored in the summary.
                    Dim prof = New DALIDENT.Professor(_ProfessorSumario.Fk_Professor)
                    Dim profSub = New DALIDENT.Professor(_ProfessorSumario.Fk_ProfessorQueFoiSubstituido)
                    toAdd.Data.OProfessor = New DTO.Professor() With {
                        .IdProfessor = _ProfessorSumario.Fk_Professor,
                        .NomeProfessor = prof.Nome,
                        .IdProfessorQueFoiSubstituido = _ProfessorSumario.Fk_ProfessorQueFoiSubstituido,
                        .NomeProfessorQueFoiSubstituido = profSub.Nome
                    }

                    toAdd.Data.OSumario = New DTO.Sumario() With {
                        .DescricaoSumario = _ProfessorSumario.DescricaoSumario,
                        .HoraInicio = _ProfessorSumario.HoraInicio,
                        .HoraTermo = _ProfessorSumario.HoraTermo,
                        .SumarioAulasConjuntas = _ProfessorSumario.SumarioAulasConjuntas,
                        .DataSumario = _ProfessorSumario.DataSumario,
                        .DataGravacao = _ProfessorSumario.DataGravacao,
                        .CreatedBy = _ProfessorSumario.CreatedBy,
                        .CreatedOn = _ProfessorSumario.CreatedOn,
                        .ModifiedBy = _ProfessorSumario.ModifiedBy,
                        .ModifiedOn = _ProfessorSumario.ModifiedOn
                    }

                    Dim _Turma = New DALENSINOBASICO.Turma(_ProfessorSumario.Fk_Turma)
                    ' The school year is reached through the class's Fk_Ano, and the designation
                    ' becomes the year abbreviation, " - ", then the class designation, e.g.
                    ' abbreviation "5º" and class "A" give "5º - A".
                    Dim _NomeAno = New DALIDENT.NomeAnoEscolar(_Turma.Fk_Ano)
                    toAdd.Data.ATurma = New DTO.Turma() With {
                        .IdTurma = _ProfessorSumario.Fk_Turma,
                        .TempoLectivoTurma = _ProfessorSumario.Fk_TempoLectivoTurma,
                        .DesignacaoTurma = $"{_NomeAno.NomeAbreviadoParaTurma} - {_Turma.Designacao}"
                    }

                    Dim _Disc = New DALENSINOBASICO.Disciplina(_ProfessorSumario.Fk_Disciplina)
                    ' Leaving Modulo empty means FriendlyID shows no module label for log-service
                    ' entries.
                    toAdd.Data.ADisciplina = New DTO.Disciplina() With {
                        .IdDisciplina = _ProfessorSumario.Fk_Disciplina,
                        .NomeDisciplina = _Disc.NomeExtenso,
                        .MateriaDaDisciplina = _ProfessorSumario.MateriaDaDisciplina,
                        .IdDisciplinaQueFoiSubstituida = _ProfessorSumario.Fk_DisciplinaQueFoiSubstituida,
                        .TurnoDiscSubstituida = _ProfessorSumario.Fk_OfertaTurnoDiscSubstituida,
                        .TurnoDisciplina = _ProfessorSumario.Fk_OfertaTurno,
                        .Modulo = "" 'Não utilizado no BE
                    }

                    'APLICAR OS FILTROS AQUI
                    Dim PassaProfessor = False
                    ' Each text filter passes when the query field is empty, or when both sides
                    ' are non-empty and the NormComp2 form of the entity name contains the
                    ' NormComp2 form of the query, so a partial name matches; a non-empty filter
                    ' against an empty name fails. The same rule repeats for discipline, year and
                    ' class.
                    If (StringExt.NullOrEmpty(query.NomeProfessor) = False AndAlso StringExt.NullOrEmpty(prof.Nome) = False AndAlso StringExt.NormComp2(prof.Nome).Contains(StringExt.NormComp2(query.NomeProfessor))) OrElse StringExt.NullOrEmpty(query.NomeProfessor) Then PassaProfessor = True
                    Dim PassaMateria = False
                    If (StringExt.NullOrEmpty(query.Disciplina) = False AndAlso StringExt.NullOrEmpty(_Disc.NomeExtenso) = False AndAlso StringExt.NormComp2(_Disc.NomeExtenso).Contains(StringExt.NormComp2(query.Disciplina))) OrElse StringExt.NullOrEmpty(query.Disciplina) Then PassaMateria = True
                    Dim PassaAno = False 'Não exisite no log
                    ' AnoTurma is matched against NomeAbreviadoParaTurma, the same text that
                    ' prefixes DesignacaoTurma above.
                    If (StringExt.NullOrEmpty(query.AnoTurma) = False AndAlso StringExt.NullOrEmpty(_NomeAno.NomeAbreviadoParaTurma) = False AndAlso StringExt.NormComp2(_NomeAno.NomeAbreviadoParaTurma).Contains(StringExt.NormComp2(query.AnoTurma))) OrElse StringExt.NullOrEmpty(query.AnoTurma) Then PassaAno = True
                    Dim PassaTurma = False
                    ' Turma is matched against the class designation alone, without the year
                    ' prefix.
                    If (StringExt.NullOrEmpty(query.Turma) = False AndAlso StringExt.NullOrEmpty(_Turma.Designacao) = False AndAlso StringExt.NormComp2(_Turma.Designacao).Contains(StringExt.NormComp2(query.Turma))) OrElse StringExt.NullOrEmpty(query.Turma) Then PassaTurma = True
                    Dim PassaData = False
                    ' A year of 1900 or earlier marks an unset bound, and the date filter only
                    ' applies when both bounds are set. Example: DataDe of 1 Jan 1900 with any
                    ' later DataAte lets every entry pass, whatever its DataSumario.
                    If (query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 AndAlso _ProfessorSumario.DataSumario.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900 Then
                        PassaData = True
                        'Ao não indicar data, esta nunca é vazia!
                    End If

                    ' An entry is kept only when all five checks pass.
                    If PassaProfessor AndAlso PassaMateria AndAlso PassaAno AndAlso PassaTurma AndAlso PassaData Then logTotal.Add(toAdd)
                Next
            Next


            ' On this path filtering happens in SQL, so the resulting rows are not checked again
            ' in memory.
            If query.TemProfissional Then
                'CÓDIGO PROFISSIONAL
                Dim FiltroSQL As String = ""
                Dim bd As String = ""
                Dim UtilService As New GLOBAL_.UtilService
                ' Each active filter appends an AND clause that refers to a named parameter
                ' instead of splicing the value into the text; the professor name is compared
                ' under an explicit accent- and case-insensitive collation.
                If StringExt.NullOrEmpty(query.NomeProfessor) = False Then FiltroSQL = FiltroSQL & " AND (UPPER(CONVERT(varchar(200), P.Nome) COLLATE Cyrillic_General_CI_AI) LIKE @NomeProfessor) "
                ' Discipline and class columns are wrapped in UPPER and their parameters are
                ' upper-cased below, so those two match regardless of case; AnoTurma is compared
                ' as given on both sides.
                If StringExt.NullOrEmpty(query.Disciplina) = False Then FiltroSQL = FiltroSQL & " AND (UPPER(C_Disciplina.NomeExtenso) LIKE @Disciplina) "
                If StringExt.NullOrEmpty(query.AnoTurma) = False Then FiltroSQL = FiltroSQL & " AND (D_NomeAnoEscolar.Designacao LIKE @AnoTurma) "
                If StringExt.NullOrEmpty(query.Turma) = False Then FiltroSQL = FiltroSQL & " AND (UPPER(M_Turma.Designacao) LIKE @Turma) "
                ' The date clause is added only when both bounds are past 1900, the same rule as
                ' the in-memory path; SQLIsBetweenParam builds it from the column and the two
                ' parameter names.
                If (query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900) Then FiltroSQL = FiltroSQL & " AND (" & UtilService.SQLIsBetweenParam("P_ProfessorSumarioApagado.DataSumario", "DataDe", "DataAte") & ") "
                ' With no filter the query is limited to 100 rows; with any filter it returns
                ' every match.
                If FiltroSQL = "" Then
                    bd = "SELECT TOP(100) P_ProfessorSumarioApagado.DataSumario, P_ProfessorSumarioApagado.NumeroSumario, P_ProfessorSumarioApagado.Descricao, "
                Else
                    bd = "SELECT P_ProfessorSumarioApagado.DataSumario, P_ProfessorSumarioApagado.NumeroSumario, P_ProfessorSumarioApagado.Descricao, "
                End If


                bd = bd & "P_ProfessorSumarioApagado.FK_Utilizador as IdUtilizadorSumarioApagado,P_ProfessorSumarioApagado.HoraInicio, P_ProfessorSumarioApagado.HoraFim, P_ProfessorSumarioApagado.CreatedOn, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao AS NomeM, "
                bd = bd & "P_ProfessorSumarioApagado.TipoUtilizador, P_ProfessorSumarioApagado.EnderecoIP, M_Turma.Designacao, D_NomeAnoEscolar.Designacao AS Ano, "
                bd = bd & "C_Disciplina.NomeExtenso, P.Nome, P_ProfessorSumarioApagado.PK_ProfessorSumarioApagado, CASE WHEN (M_OfertaTurno.Numero IS NULL) THEN 0 ELSE M_OfertaTurno.Numero END AS Turno "
                ' Modules reach the deleted summary through the module distribution in a nested
                ' join, so inner joins drop summaries that lack a distribution, discipline, class
                ' or year row, while the professor and shift are outer joins: a missing professor
                ' gives a null name and a missing shift gives Turno 0 through the CASE above.
                bd = bd & "FROM C_ModuloCurricular INNER JOIN "
                bd = bd & "M_DistribuicaoModulo ON C_ModuloCurricular.PK_ModuloCurricular = M_DistribuicaoModulo.FK_ModuloCurricular INNER JOIN "
                bd = bd & "P_ProfessorSumarioApagado INNER JOIN "
                bd = bd & "C_Disciplina ON P_ProfessorSumarioApagado.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
                bd = bd & "M_Turma ON P_ProfessorSumarioApagado.FK_Turma = M_Turma.PK_Turma ON "
                bd = bd & "M_DistribuicaoModulo.PK_DistribuicaoModulo = P_ProfessorSumarioApagado.FK_DistribuicaoModulo INNER JOIN "
                bd = bd & "D_NomeAnoEscolar ON M_Turma.FK_Ano = D_NomeAnoEscolar.PK_NomeAnoEscolar LEFT OUTER JOIN "
                ' D_Professor is read from another database whose name comes from the provider
                ' helper, qualified with dbo.
                bd = bd & SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident & ".dbo.D_Professor AS P ON P_ProfessorSumarioApagado.FK_Professor = P.PK_Professor LEFT OUTER JOIN "
                bd = bd & "M_OfertaTurno ON P_ProfessorSumarioApagado.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno "

                If FiltroSQL <> "" Then
                    ' PK > 0 gives the WHERE clause a head so that every filter fragment can start
                    ' with AND.
                    bd = bd & "WHERE (P_ProfessorSumarioApagado.PK_ProfessorSumarioApagado > 0) " & FiltroSQL
                End If
                ' All parameters are sent on every call, even those not referenced in the SQL;
                ' Disciplina and Turma are upper-cased with a guard against Nothing, and date
                ' bounds of 1900 or earlier are sent as SQL.EmptyParam.
                Dim dtBd As DataTable = SQL.Q(BdItem.Profissional,
                                 bd,
                                  SQL.Parameter("NomeProfessor", "%" & query.NomeProfessor & "%"),
                                     SQL.Parameter("Disciplina", "%" & If(query.Disciplina, "").ToUpper & "%"),
                                     SQL.Parameter("AnoTurma", "%" & query.AnoTurma & "%"),
                                     SQL.Parameter("Turma", "%" & If(query.Turma, "").ToUpper & "%"),
                                     If(query.DataDe.Year > 1900, SQL.Parameter("DataDe", query.DataDe.Date), SQL.EmptyParam),
                                     If(query.DataAte.Year > 1900, SQL.Parameter("DataAte", query.DataAte.Date), SQL.EmptyParam))

                ' The distinct user ids in the result are resolved to names in one call, giving a
                ' lookup that each row below uses.
                Dim dtUser As Dictionary(Of Integer, String) = GLOBAL_.UtilizadorService.HashNomesUtilizadores(dtBd.Distinct(Of Integer)("IdUtilizadorSumarioApagado"))

                For Each bRow As DataRow In dtBd.Rows
                    'Construir os DTO'S
                    Dim User = DataRows.Try(Of String)(bRow, "TipoUtilizador", "")
                    Dim UserId = DataRows.Try(Of Integer)(bRow, "IdUtilizadorSumarioApagado", 0)
                    If UserId <> 0 Then
                        ' The name is prefixed only when the user type is not already of the form
                        ' "name (type)", that is unless it contains "(" and ends with ")".
                        ' Example: type "Professor" with an id present in dtUser becomes the
                        ' mapped name followed by " (Professor)"; an id of 0 or one missing from
                        ' dtUser keeps the raw type.
                        If Not (Not String.IsNullOrWhiteSpace(User) AndAlso User.Contains("(")) OrElse User.EndsWith(")") = False Then
                            If dtUser.ContainsKey(UserId) Then
                                User = $"{dtUser(UserId)} ({User})"
                            End If
                        End If
                    End If

                    ' Missing columns fall back to the defaults given in each DataRows.Try call,
                    ' so a missing date reads as 1900-01-01 and a missing id as 0.
                    Dim toAdd = New SumariosApagados.DTOLog() With {
                        .CreatedBy = User,
                        .CreatedOn = DataRows.Try(Of Date)(bRow, "CreatedOn", New Date(1900, 1, 1)),
                        .IP = DataRows.Try(Of String)(bRow, "EnderecoIP", "")
                    }

                    ' Professional rows carry no professor ids and no substitution, so ids are 0
                    ' and the substituted name is empty.
                    toAdd.Data.OProfessor = New DTO.Professor() With {
                        .IdProfessor = 0,
                        .NomeProfessor = DataRows.Try(Of String)(bRow, "Nome", ""),
                        .IdProfessorQueFoiSubstituido = 0,
                        .NomeProfessorQueFoiSubstituido = ""
                    }

                    toAdd.Data.OSumario = New DTO.Sumario() With {
                        .DescricaoSumario = DataRows.Try(Of String)(bRow, "Descricao", ""),
                        .HoraInicio = DataRows.Try(Of String)(bRow, "HoraInicio", ""),
                        .HoraTermo = DataRows.Try(Of String)(bRow, "HoraFim", ""),
                        .SumarioAulasConjuntas = "",
                        .DataSumario = DataRows.Try(Of Date)(bRow, "DataSumario", New Date(1900, 1, 1)).Date,
                        .DataGravacao = New Date(1900, 1, 1).Date,
                        .CreatedBy = "",
                        .CreatedOn = New Date(1900, 1, 1).Date,
                        .ModifiedBy = "",
                        .ModifiedOn = New Date(1900, 1, 1).Date
                        }

                    ' The "(PROF) " prefix tells professional class designations apart from
                    ' log-service ones in the merged list.
                    toAdd.Data.ATurma = New DTO.Turma() With {
                        .IdTurma = 0,
                        .TempoLectivoTurma = 0,
                        .DesignacaoTurma = "(PROF) " & DataRows.Try(Of String)(bRow, "Ano", "") & " - " & DataRows.Try(Of String)(bRow, "Designacao", "")
                    }

                    ' Turno 0, which the query yields for a missing shift, is shown as "(TT)" by
                    ' FriendlyID; Modulo joins the module code and name.
                    toAdd.Data.ADisciplina = New DTO.Disciplina() With {
                        .IdDisciplina = 0,
                        .NomeDisciplina = DataRows.Try(Of String)(bRow, "NomeExtenso", ""),
                        .MateriaDaDisciplina = False,
                        .IdDisciplinaQueFoiSubstituida = 0,
                        .TurnoDiscSubstituida = 0,
                        .TurnoDisciplina = DataRows.Try(Of Integer)(bRow, "Turno", 0),
                        .Modulo = "Módulo: " & DataRows.Try(Of String)(bRow, "Codigo", "") & " - " & DataRows.Try(Of String)(bRow, "NomeM", "")
                    }

                    'Adicionar aos logs
                    logTotal.Add(toAdd)
                Next
            End If

            If query.TemEFA Then
                'CÓDIGO EFA


            End If

            Return logTotal
        End Function

        ''' <summary>
        ''' Groups the four parts of a log entry; each part is created with the DTO, so GetLog can
        ''' set their fields and FriendlyID can read them without null checks.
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
            ''' The CreatedBy, CreatedOn, ModifiedBy and ModifiedOn values that GetLog sets come
            ''' from BaseDTO.
            ''' </summary>
            Public Class Sumario
                Inherits BaseDTO
                Public Property DescricaoSumario As String
                Public Property SumarioAulasConjuntas As String
                Public Property DataSumario As DateTime
                Public Property DataGravacao As DateTime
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
                ''' <summary>
                ''' A value of 0 is shown as "(TT)" and a negative value leaves the shift out of
                ''' FriendlyID.
                ''' </summary>
                Public Property TurnoDisciplina As Integer
                Public Property MateriaDaDisciplina As Boolean
                Public Property IdDisciplinaQueFoiSubstituida As Integer
                Public Property TurnoDiscSubstituida As Integer
                Public Property Modulo As String
            End Class

        End Class

        ''' <summary>
        ''' Wraps one log entry for the ILogType consumer: author, time and IP at the top level, and
        ''' the nested DTO reachable only within the assembly through Data.
        ''' </summary>
        Public Class DTOLog
            Implements I

            Private _CreatedBy As String
            Private _CreatedOn As DateTime
            Private _IP As String
            ''' <summary>
            ''' Created with the instance, so Data is never Nothing; the read-only property hands
            ''' out this one object for GetLog to fill.
            ''' </summary>
            Private _Data As New DTO

            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return _CreatedBy
                End Get
                Set(value As String)
                    _CreatedBy = value
                End Set
            End Property

            Public Property CreatedOn As Date Implements I.CreatedOn
                Get
                    Return _CreatedOn
                End Get
                Set(value As Date)
                    _CreatedOn = value
                End Set
            End Property

            Public Function FriendlyID() As String Implements I.FriendlyID
                Dim descr As String = ""
                ' Descriptions longer than 100 characters are cut to their first 100 and marked "
                ' (...)"; Len and Left treat Nothing as empty text.
                If Len(_Data.OSumario.DescricaoSumario) > 100 Then
                    descr = Left(_Data.OSumario.DescricaoSumario, 100) & " (...)"
                Else
                    descr = _Data.OSumario.DescricaoSumario
                End If
                Dim aModulo As String = ""
                ' An empty Modulo, as on the log-service path, stays an empty string, and
                ' String.Join still gives it a slot between separators.
                If _Data.ADisciplina.Modulo <> "" Then aModulo = _Data.ADisciplina.Modulo
                Dim Turno = ""
                ' Shift 0 reads "Turno: (TT)" and a positive shift shows its number, e.g. 2 gives
                ' "Turno: 2"; a negative shift leaves Turno empty.
                If _Data.ADisciplina.TurnoDisciplina >= 0 Then
                    Turno = "Turno: " & If(_Data.ADisciplina.TurnoDisciplina = 0, "(TT)", CStr(_Data.ADisciplina.TurnoDisciplina))
                End If
                ' The parts are joined with ", " in a fixed order; DataSumario is turned into text
                ' by the & operator, which uses the current culture.
                Dim toret = String.Join(", ", "Turma: " & _Data.ATurma.DesignacaoTurma,
                                "Disciplina: " & _Data.ADisciplina.NomeDisciplina,
                                aModulo,
                                Turno,
                                "Professor: " & _Data.OProfessor.NomeProfessor,
                                "Professor Substituido: " & _Data.OProfessor.NomeProfessorQueFoiSubstituido,
                                "Data Sumário: " & _Data.OSumario.DataSumario,
                                "Inicio: " & _Data.OSumario.HoraInicio,
                                "Fim: " & _Data.OSumario.HoraTermo,
                                "Sumário: " & descr)
                Return toret
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dumps only the nested DTO in ServiceStack's readable format, so CreatedBy,
                ' CreatedOn and IP are not part of the output.
                Return ServiceStack.Text.TypeSerializer.Dump(Of DTO)(_Data)
            End Function

            Public Property IP As String Implements I.IP
                Get
                    Return _IP
                End Get
                Set(value As String)
                    _IP = value
                End Set
            End Property

        End Class

    End Class
End Namespace
