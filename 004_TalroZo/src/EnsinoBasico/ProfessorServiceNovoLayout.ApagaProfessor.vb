' Serves the individual-support summary screens and teacher removal. It reads the date span of a
' teacher's support summaries and checks for a duplicate summary. It finds students of a support
' group who already have another group's summary at the same date and hour, and turns that list
' into a validation message. It lists a teacher's classes with joint-class groups merged into one
' entry each. It checks whether a teacher key appears in any FK_Professor-like column of two
' databases, or rewrites it everywhere. The eligibility check and the rewrite both use the same
' skip rules, so they cover the same set of columns.
Option Strict Off
Imports DataWareHouse.Disciplinas
Imports Faturacao
Imports InovarDal.DALCAELUM
Imports InovarDal.DALDATAWAREHOUSE
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALENSINOSECUNDARIO
Imports InovarDal.DALIDENT
Imports InovarDal.DALInfraEstruturas
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Web
Imports MilaLia.E360WsProxy
Imports MilaLia.Notificacoes
Imports MilaLia.Utilizadores
Imports TalroZo.ENSINOBASICO
Imports TalroZo.GLOBAL_
Imports ServiceStack.Text

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

#Region "Apoio Individual Aulas Nivelamento"




        ''' <summary>
        ''' Returns a two-element sequence: the earliest and latest DataSumario of this teacher's
        ''' summaries for the discipline and group inside inicio1p..termo3p. For example, summaries
        ''' on days 5, 12 and 20 of the range give {day 5, day 20}.
        ''' </summary>
        Public Function GetMinMaxDatasSumariosApoioIndividualProfessor(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, inicio1p As Date,
                                                                       termo3p As Date) As IEnumerable(Of Date?)

            ' A zero key or a reversed range gives {Nothing, Nothing} without querying. Callers
            ' always get two elements, so they can index positions 0 and 1 safely.
            If pkProfessor = 0 OrElse pkDisciplina = 0 OrElse termo3p < inicio1p Then
                Return {Nothing, Nothing}
            End If

            ' The aliases DataInicio and DataTermo must match the names read back further down.
            Dim dtMinMax As DataTable =
                    DB.Select({
                        New Aggregate(SumarioApoioIndividual.Columns.DataSumario, "DataInicio", AggregateFunction.Min),
                        New Aggregate(SumarioApoioIndividual.Columns.DataSumario, "DataTermo", AggregateFunction.Max)
                    }).From(SumarioApoioIndividual.Schema).
                    _
                    Where(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor).
                    And(SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                    And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo).
                    And(SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(inicio1p, termo3p).
                    ExecuteDataSet().Tables(0)

            ' When nothing matches, SQL MIN/MAX still return one row with NULL values. So the
            ' no-data case normally reaches the two reads below rather than this branch.
            If IsNothing(dtMinMax) OrElse dtMinMax.Rows.Count = 0 Then
                Return {Nothing, Nothing}
            End If

            Dim dataInicio As Date? = dtMinMax.Rows(0).Try(Of Date?)("DataInicio")
            Dim dataTermo As Date? = dtMinMax.Rows(0).Try(Of Date?)("DataTermo")

            Return {dataInicio, dataTermo}

        End Function

        ''' <summary>
        ''' Verifica se já existe um sumário de apoio individual associado a um professor numa disciplina, num grupo e numa determinada dataSumario
        ''' </summary>
        ''' <param name="data">dataSumario do sumário</param>
        ''' <param name="horaInicio">hora de início do sumário</param>
        ''' <param name="grupo">grupo do aluno[na turmaAluno]</param>
        ''' <param name="pkDisciplina">pk da disciplina</param>
        ''' <param name="pkProfessor">pk do professor</param>
        ''' <returns>Retorna true se já existe o sumário e false se não existe</returns>
        Public Function VerificaSeJaExisteSumarioApoio(data As DateTime, horaInicio As String, grupo As String, pkDisciplina As Integer, pkProfessor As Integer) As Boolean
            ' In VB, comparing a DateTime with Nothing tests for its default value. Incomplete
            ' input is reported as "does not exist" instead of raising an error. The grupo
            ' argument is not checked here.
            If data = Nothing OrElse String.IsNullOrWhiteSpace(horaInicio) OrElse pkDisciplina = 0 OrElse pkProfessor = 0 Then Return False

            ' Counts summaries on the same calendar day, with the time part dropped through .Date.
            ' HoraInicio is matched as an exact string, so differently formatted times do not
            ' count as the same hour.
            Dim count As Integer = DB.Select(
                    {New Aggregate(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, AggregateFunction.Count)}
                                             ).From(SumarioApoioIndividual.Schema
                                                    ).Where(SumarioApoioIndividual.Columns.DataSumario).IsEqualTo(data.Date
                                                            ).And(SumarioApoioIndividual.Columns.HoraInicio).IsEqualTo(horaInicio
                                                                  ).And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo
                                                                        ).And(SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina
                                                                              ).And(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor).ExecuteScalar(Of Integer)()

            Return count > 0
        End Function

        ''' <summary>
        ''' Finds students of this teacher's support group who are active on the given day and also
        ''' belong to another support group that already has a summary at the same date and start
        ''' hour. It returns one DTO per conflicting row, so a student with several clashes appears
        ''' several times. An empty list means there is no clash.
        ''' </summary>
        Public Function DaListaAlunosGrupoApoioSumariadosAMesmaHora(data As DateTime, horaInicio As String, grupo As String, pkDisciplina As Integer, pkProfessor As Integer, anoLectivo As Integer) As IEnumerable(Of DALDTOs.dtoAlunosRelatorios)
            Dim us As New GLOBAL_.UtilService
            Dim dtoListaAlunos As New List(Of DALDTOs.dtoAlunosRelatorios)

            ' Invalid input gives an empty list, which
            ' VerificaSeHaAlunosGrupoApoioSumariadosAMesmaHora treats as valid.
            If data = Nothing OrElse String.IsNullOrWhiteSpace(horaInicio) OrElse pkDisciplina = 0 OrElse pkProfessor = 0 Then Return dtoListaAlunos

            ' First step: the students whose support record for this group, discipline, teacher
            ' and school year is active on the day. Active means IniciadoEm is set and on or
            ' before the date, and TerminadoEm is empty or on or after it.
            Dim dt As DataTable = DB.Select(FichaApoio.Columns.Fk_Aluno
                                                ).From(FichaApoio.Schema
                                                       ).Where(FichaApoio.Columns.Grupo).IsEqualTo(grupo
                                                               ).And(FichaApoio.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina
                                                                     ).And(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor
                                                                           ).And(FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo
                                                                                 ).AndExpression(FichaApoio.Columns.IniciadoEm).IsNotNull.And(FichaApoio.Columns.IniciadoEm).IsLessThanOrEqualTo(data.Date).CloseExpression _
                                                                                 .AndExpression(FichaApoio.Columns.TerminadoEm).IsNull.Or(FichaApoio.Columns.TerminadoEm).IsGreaterThanOrEqualTo(data.Date).CloseExpression.ExecuteDataSet().Tables(0)
            ' Distinct student keys from the first step. Only these are checked for clashes in the
            ' second query.
            Dim alunos As List(Of Integer) = dt.Distinct(FichaApoio.Columns.Fk_Aluno)

            ' Placeholders {0}–{12} are filled from the array below. {11} is the WHERE clause and
            ' {12} is the summary's group column, joined to FA's group column {1]. Summaries link
            ' to support records through group, discipline and teacher. Unqualified column names
            ' in the WHERE depend on each name existing in only one of the joined tables.
            Dim [select] As String = <sql>
                                       SELECT FA.{0}
                                       , FA.{1}
                                       , D.{2}
                                        FROM {3} AS FA
                                       INNER JOIN {4} AS SA
                                        ON SA.{5} = FA.{6}
                                        AND SA.{7} = FA.{8}
                                        AND SA.{12} = FA.{1}
                                       INNER JOIN {9} AS D ON D.{10} = FA.{6}
                                       WHERE {11}
                                   </sql>.Value.FormatWith({FichaApoio.Columns.Fk_Aluno, FichaApoio.Columns.Grupo,
                                                            Disciplina.Columns.NomeExtenso, Tables.FichaApoio,
                                                            Tables.SumarioApoioIndividual, SumarioApoioIndividual.Columns.Fk_Disciplina,
                                                            FichaApoio.Columns.Fk_Disciplina, SumarioApoioIndividual.Columns.Fk_Professor,
                                                            FichaApoio.Columns.Fk_ProfessorApoio, Tables.Disciplina,
                                                            Disciplina.Columns.Pk_Disciplina, String.Join(" AND ",
                                                                {
                                                                    us.SQLDateEqual(SumarioApoioIndividual.Columns.DataSumario, "@data"),
                                                                    "{0} = @horaInicio ".FormatWith(SumarioApoioIndividual.Columns.HoraInicio),
                                                                    "({0} IS NOT NULL AND {0} <= {1})".FormatWith(FichaApoio.Columns.IniciadoEm, SumarioApoioIndividual.Columns.DataSumario),
                                                                    "({0} IS NULL OR {0} >= {1})".FormatWith(FichaApoio.Columns.TerminadoEm, SumarioApoioIndividual.Columns.DataSumario),
                                                                    "{0} = @anoLectivo ".FormatWith(FichaApoio.Columns.AnoLectivo),
                                                                    "NOT (" & String.Join(" AND ",
                                                                          {
                                                                              "SA.{0} = @grupo ".FormatWith(SumarioApoioIndividual.Columns.Grupo),
                                                                              "SA.{0} = @pkDisciplina ".FormatWith(SumarioApoioIndividual.Columns.Fk_Disciplina),
                                                                              "SA.{0} = @pkProfessor ".FormatWith(SumarioApoioIndividual.Columns.Fk_Professor)
                                                                          }
                                                                      ) & ")"
                                                                }
                                                        ),
                                                            SumarioApoioIndividual.Columns.Grupo
                                                        })


            ' Students are sent in chunks of at most 2000 keys, each written as a literal IN list
            ' and appended to the shared SELECT. Results from every chunk are merged into one
            ' table.
            dt = New DataTable
            For Each lst As List(Of Integer) In us.GetSplittedList(alunos, 2000)
                dt.Merge(SQL.Q(BdItem.Nave, [select] & " AND FA.{0} IN {1}".FormatWith(FichaApoio.Columns.Fk_Aluno, GLOBAL_.UtilService.BuildIN(lst, "")),
                               SQL.Parameter("data", data.Date),
                               SQL.Parameter("horaInicio", horaInicio),
                               SQL.Parameter("anoLectivo", anoLectivo),
                               SQL.Parameter("grupo", grupo),
                               SQL.Parameter("pkDisciplina", pkDisciplina),
                               SQL.Parameter("pkProfessor", pkProfessor)))
            Next
            ' With no clashing rows, the method returns before loading student identities.
            If dt.Rows.Count = 0 Then
                Return dtoListaAlunos
            End If

            ' Student identities are loaded once for all distinct students in the result. The
            ' lookup below throws if a key has no entry in the dictionary.
            Dim dicAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(dt.Distinct(FichaApoio.Columns.Fk_Aluno))

            For Each row As DataRow In dt.Rows

                Dim pkAluno As Integer = row.Try(FichaApoio.Columns.Fk_Aluno, 0)
                Dim grupoAluno As String = row.Try(Of String)(FichaApoio.Columns.Grupo, "")
                Dim nomeDisciplina As String = row.Try(Of String)(Disciplina.Columns.NomeExtenso, "")

                ' Only the student name, discipline name, key and group are filled in. The other
                ' constructor arguments are placeholders.
                dtoListaAlunos.Add(New DALDTOs.dtoAlunosRelatorios("", dicAlunos(pkAluno).Nome, nomeDisciplina, 0, "", 0, pkAluno, grupoAluno, Nothing, Nothing))
            Next

            Return dtoListaAlunos
        End Function

        ''' <summary>
        ''' Wraps the clash list in a ValidationResult. Each clashing row adds one line naming the
        ''' student, the other group and its discipline. An empty list gives a valid result.
        ''' </summary>
        Public Function VerificaSeHaAlunosGrupoApoioSumariadosAMesmaHora(data As DateTime, horaInicio As String, grupo As String, pkDisciplina As Integer, pkProfessor As Integer, anoLectivo As Integer) As ValidationResult
            Dim alunosSumariadosAMesmaHora As IEnumerable(Of DALDTOs.dtoAlunosRelatorios) = DaListaAlunosGrupoApoioSumariadosAMesmaHora(data, horaInicio, grupo, pkDisciplina, pkProfessor, anoLectivo)
            If alunosSumariadosAMesmaHora.Any Then
                Dim mensagem As String = "Já existem alunos sumariados neste dia/tempo:" & Environment.NewLine & String.Join(Environment.NewLine, alunosSumariadosAMesmaHora.Select(Function(x) $"- {x.nomeAluno}, no grupo {x.grupo} de apoio a {x.nomeDisciplina}"))
                Return ValidationResult.NotValidResult(mensagem)
            Else
                Return ValidationResult.ValidResult
            End If
        End Function

        ''' <summary>
        ''' Lists the teacher's active classes for the school year. Classes without a joint-class
        ''' group become one entry each. Classes that share a group are merged into a single entry.
        ''' Non-joint entries come first, then one entry per group.
        ''' </summary>
        Public Function DaListaTurmasConjuntasENaoConjuntasProfessor(pkProfessor As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOTurmasProfessorParaSumarioSubstituicao)
            Dim turmaNaoConjunta As New List(Of DALDTOs.DTOTurmasProfessorParaSumarioSubstituicao)
            Dim hashGruposConjunta As New Dictionary(Of Integer, DALDTOs.DTOTurmasProfessorParaSumarioSubstituicao)

            ' The LEFT OUTER JOIN keeps classes that have no joint-class group, and for them Grupo
            ' comes back NULL. DISTINCT removes duplicates caused by several offers per class, but
            ' a class under two groups still yields two rows.
            Using dt As DataTable = DB.Select("DISTINCT " & Turma.Columns.Pk_Turma & " Pk_Turma",
                                          Turma.Columns.Fk_Ano & " Fk_Ano",
                                          Turma.Columns.Designacao & " Designacao",
                                          Turma.Columns.Fk_Escola & " Fk_Escola",
                                          GrupoAulasConjunta.Columns.Grupo & " Grupo"
                                          ).From(Turma.Schema
                                          ).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn
                                          ).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn
                                          ).InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn
                                          ).LeftOuterJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn
                                          ).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo
                                          ).And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor
                                          ).And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0
                                          ).ExecuteDataSet().Tables(0)

                ' Year and school lookups are built once from the distinct keys. The indexing
                ' below throws if a key is absent from them.
                Dim hashNomeAnoEscolar As Dictionary(Of Integer, NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))
                Dim hashEscolaAgrupamento As Dictionary(Of Integer, EscolasAgrupamento) = UtilService.HashEscolaAgrupamento(dt.Distinct("Fk_Escola"))
                Dim globalUtilService As New GLOBAL_.UtilService

                For Each r As DataRow In dt.Rows
                    ' A NULL Grupo is read as 0, which marks a class that is not part of a joint
                    ' group.
                    Dim grupo As Integer = globalUtilService.TryGetValue(Of Integer)(r("Grupo"), 0)
                    Dim nomeAgrupamento As String = hashEscolaAgrupamento(r.Try("Fk_Escola", 0)).NomeEscola

                    Dim nomeAnoAbreviado = hashNomeAnoEscolar(r.Try("Fk_Ano", 0)).NomeAbreviadoParaTurma

                    Dim dtoTurma As New DALDTOs.DTOTurmasProfessorParaSumarioSubstituicao(r.Try("Pk_Turma", 0), r.Try("Designacao"), nomeAgrupamento, nomeAnoAbreviado)
                    ' The first row of a group stores its own DTO. Later rows of that group add
                    ' their class and designation to the stored DTO. For example, classes 10 and
                    ' 11 in group 7 give one DTO for 10 that then gains 11.
                    If grupo = 0 Then
                        turmaNaoConjunta.Add(dtoTurma)
                    Else
                        If hashGruposConjunta.ContainsKey(grupo) Then
                            dtoTurma = hashGruposConjunta(grupo)
                            dtoTurma.AddTurma(r.Try("Pk_Turma", 0))
                            dtoTurma.AddDesignacao(r.Try("Designacao"), nomeAnoAbreviado)
                        End If
                        hashGruposConjunta(grupo) = dtoTurma
                    End If

                Next
            End Using

            Return turmaNaoConjunta.Concat(hashGruposConjunta.Values).ToList
        End Function

        ''' <summary>
        ''' Returns False as soon as any FK_Professor-like column in Caelum, then Nave, holds the
        ''' key, and True only if every scanned column is free. Columns are found in the SQL Server
        ''' catalog views sysobjects and syscolumns. The underscore in the LIKE pattern is a
        ''' single-character wildcard.
        ''' </summary>
        Public Function VerificaSeProfessorPodeSerEliminado(pkprofessor As Integer) As Boolean
            Const FK_PROFESSOR_SQL As String = "SELECT t.name tabela, c.name coluna FROM sysobjects t JOIN syscolumns c ON t.ID = c.ID WHERE c.name LIKE 'FK_Professor%'"
            Const SEARCH_SQL As String = "SELECT * FROM {0} WHERE {1} = @pkprofessor "
            Using dt As DataTable = SQL.Q(BdItem.Caelum, FK_PROFESSOR_SQL, SQL.EmptyParam)
                ' Excludes the user-to-teacher link table in Caelum from the scan.
                For Each dr In dt.Select("tabela <> '" & Tables.LigacaoUtilizadorProfessor & "'")
                    Dim tabela As String = dr.Try("tabela")
                    Dim coluna As String = dr.Try("coluna")

                    If PesquisaFKProfessorIgnoraColunaTabela(BdItem.Caelum, tabela, coluna) Then
                        Continue For
                    End If

                    ' Table and column names cannot be SQL parameters, so they are formatted into
                    ' the text. Only the key is passed as a parameter.
                    Using dtProfessor As DataTable = SQL.Q(BdItem.Caelum, String.Format(SEARCH_SQL, tabela, coluna), SQL.Parameter("pkprofessor", pkprofessor))
                        If dtProfessor.Rows.Count = 0 Then
                            Continue For
                        Else
                            Return False
                        End If

                    End Using
                Next
            End Using
            ' Same scan on Nave, leaving out the pre-school syntheses backup table.
            Using dt As DataTable = SQL.Q(BdItem.Nave, FK_PROFESSOR_SQL, SQL.EmptyParam)
                For Each dr In dt.Select("tabela <> '" & Tables.ProfessorSintesesPreEscolar_Bak & "'")
                    Dim tabela As String = dr.Try("tabela")
                    Dim coluna As String = dr.Try("coluna")

                    If PesquisaFKProfessorIgnoraColunaTabela(BdItem.Nave, tabela, coluna) Then
                        Continue For
                    End If

                    Using dtProfessor As DataTable = SQL.Q(BdItem.Nave, String.Format(SEARCH_SQL, tabela, coluna), SQL.Parameter("pkprofessor", pkprofessor))
                        If dtProfessor.Rows.Count = 0 Then
                            Continue For
                        Else
                            Return False
                        End If

                    End Using
                Next
            End Using


            Return True
        End Function

        ''' <summary>
        ''' Writes a log entry carrying a Professor object for the key, then hands the key to
        ''' DocenteService.DesactivarDocente. No rows are removed in this method.
        ''' </summary>
        Public Sub ApagaProfessor(pkprofessor As Integer, ip As String, user As String)
            Dim lservice As New LogService(user, ip)
            lservice.SetLog("32EAFB38-81A6-42A9-B8C7-17A234FAF9A4", New Professor(pkprofessor))
            Dim service As New DocenteService
            service.DesactivarDocente(pkprofessor, user)
        End Sub

        ''' <summary>
        ''' Rewrites every FK_Professor-like column from the old key to the new one, in both
        ''' databases. It uses the same exclusions as VerificaSeProfessorPodeSerEliminado, so the
        ''' rewrite touches exactly the columns that the check scans. One UPDATE is sent per column.
        ''' </summary>
        Public Sub AlteraTodosFKProfessor(pkprofessorantigo As Integer, pkprofessornovo As Integer)
            Const FK_PROFESSOR_SQL As String = "SELECT t.name tabela, c.name coluna FROM sysobjects t JOIN syscolumns c ON t.ID = c.ID WHERE c.name LIKE 'FK_Professor%'"
            ' {1} is used twice, so the same column is both set and filtered. Rows holding other
            ' teachers' keys are left unchanged.
            Const UPDATE_SQL As String = "UPDATE {0} SET {1} = @pkprofessornovo WHERE {1} = @pkprofessorantigo "
            Using dt As DataTable = SQL.Q(BdItem.Caelum, FK_PROFESSOR_SQL, SQL.EmptyParam)
                For Each dr As DataRow In dt.Select("tabela <> '" & Tables.LigacaoUtilizadorProfessor & "'")

                    Dim coluna As String = dr.Try("coluna")
                    Dim tabela As String = dr.Try("tabela")


                    If PesquisaFKProfessorIgnoraColunaTabela(BdItem.Caelum, tabela, coluna) Then
                        Continue For
                    End If

                    SQL.X(BdItem.Caelum, String.Format(UPDATE_SQL, dr.Try("tabela"), coluna),
                          SQL.Parameter("pkprofessornovo", pkprofessornovo),
                                        SQL.Parameter("pkprofessorantigo", pkprofessorantigo))
                Next
            End Using
            Using dt As DataTable = SQL.Q(BdItem.Nave, FK_PROFESSOR_SQL, SQL.EmptyParam)
                For Each dr As DataRow In dt.Select("tabela <> '" & Tables.ProfessorSintesesPreEscolar_Bak & "'")
                    Dim coluna As String = dr.Try("coluna")
                    Dim tabela As String = dr.Try("tabela")

                    If PesquisaFKProfessorIgnoraColunaTabela(BdItem.Nave, tabela, coluna) Then
                        Continue For
                    End If

                    SQL.X(BdItem.Nave, String.Format(UPDATE_SQL, tabela, coluna),
                                        SQL.Parameter("pkprofessornovo", pkprofessornovo),
                                        SQL.Parameter("pkprofessorantigo", pkprofessorantigo))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Skip rules shared by the eligibility check and the key rewrite. In Caelum,
        ''' FK_ProfessorActividadeNaoLectiva is skipped in every table. In Nave, the four summary
        ''' tables keep only their FK_Professor column, and two deleted-summary tables drop one
        ''' named column each. Any other database skips nothing.
        ''' </summary>
        Private Function PesquisaFKProfessorIgnoraColunaTabela(bd As BdItem, tabela As String, coluna As String) As Boolean
            If bd = BdItem.Caelum Then
                If coluna = "FK_ProfessorActividadeNaoLectiva" Then
                    Return True
                End If
            ElseIf bd = BdItem.Nave Then
                ' For these four tables, any column other than FK_Professor is ignored. For
                ' example, a second FK_Professor… column in P_SumarioApoio is not scanned or
                ' rewritten.
                If tabela.IsIn({"A_SumarioApoioIndividual", "P_ProfessorPresenteSumario", "P_SumarioApoio", "P_SumariosActividadesNaoLectivas"}) AndAlso coluna <> "FK_Professor" Then
                    Return True
                ElseIf tabela = "P_SumarioApagado" AndAlso coluna = "FK_ProfessorSumario" Then
                    Return True
                ElseIf tabela = "P_SumarioApagadoModulos" AndAlso coluna = "FK_ProfessorSumarioModulo" Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Verifica se os grupos passados de aulas conjuntas estão a ser utilizados por outro professor
        ''' </summary>
        ''' <param name="pkprofessor"></param>
        ''' <param name="grupos"></param>
        ''' <returns>Devolve um dicionário com o grupo e uma flag True se pode ser utilizado e False se não pode</returns>
        Public Function VerificaSeGruposAulasConjuntasPodemSerUtilizados(pkprofessor As Integer, grupos As List(Of Integer)) As Dictionary(Of Integer, Boolean)
            ' Every requested group starts as usable. Duplicate entries in the list collapse into
            ' one key.
            Dim mapa As New Dictionary(Of Integer, Boolean)
            For Each grupo In grupos
                mapa(grupo) = True
            Next

            ' Selects the requested groups that are attached to an offer of any other teacher. The
            ' ordering does not affect the returned dictionary.
            Using dt = DB.Select("DISTINCT " & GrupoAulasConjunta.Columns.Grupo & " Grupo"
                                    ).From(OfertaProfessor.Schema
                                    ).InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn
                                    ).Where(GrupoAulasConjunta.Columns.Grupo).In(grupos
                                            ).And(OfertaProfessor.Columns.Fk_Professor).IsNotEqualTo(pkprofessor
                                            ).OrderAsc(GrupoAulasConjunta.Columns.Grupo
                                    ).ExecuteDataSet.Tables(0)

                ' Each group found here becomes False. For example, groups {3, 5} where 5 belongs
                ' to another teacher give {3: True, 5: False}.
                For Each r As DataRow In dt.Rows
                    mapa(r.Try(Of Integer)("Grupo", 0)) = False
                Next
            End Using

            Return mapa
        End Function

#End Region

    End Class
End Namespace
