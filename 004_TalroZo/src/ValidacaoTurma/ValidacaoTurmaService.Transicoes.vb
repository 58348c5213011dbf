' Maintains secondary-school qualification records (D_HabilitacoesSecundario) and their grade rows
' (D_HabilitacoesSecundarioNotas). It normalises stored exam grades and completion dates, deletes
' grade rows and qualifications left without a parent, fills in internal course codes, and
' recomputes the Transita10Ano and Transita11Ano flags. The transition methods work over the
' class-level listaHabilitacoes collection, load each qualification's grades through AlunoService,
' and decide transitions with SecundarioService.CalculaTransicaoDeAno. GetTransicoes compares each
' fresh result with a stored change log and reports the student as an anomaly, rather than saving,
' when they disagree. Data fixes run as direct SQL against the Ident database, except the course
' cleanup, which runs on the Basico connection and reaches Ident by its database name.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoSecundario
Imports TalroZo.GLOBAL_

Namespace ValidacaoTurma
    Partial Public Class ValidacaoTurmaService

        ''' <summary>
        ''' Cleans exam data in three passes. The rounding and date passes share one Try, so an
        ''' error in either stops both and is discarded. The greater-than-20 pass has its own Try
        ''' and runs regardless. Rounding runs first, so a grade like 145.6 becomes 146 before it is
        ''' scaled.
        ''' </summary>
        Private Sub ConverteNotasExame()
            Try

                ' Determine what values in the notaExame have '.' or ','

                Dim dt As DataTable = SQL.Q(BdItem.Ident, _
                        "SELECT PK_HabilitacoesSecundarioNotas, NotaExame FROM D_HabilitacoesSecundarioNotas " & _
                        "JOIN D_HabilitacoesSecundario ON FK_HabilitacoesSecundario = PK_HabilitacoesSecundario " & _
                        "WHERE IsNumeric(NotaExame) = 1 And (NotaExame LIKE '%.%' OR NotaExame LIKE '%,%')", SQL.EmptyParam)

                ' Because of the JOIN, only grades whose row points to an existing qualification
                ' are selected here.
                For Each row As DataRow In dt.Rows
                    Dim idToChange As Integer = row("PK_HabilitacoesSecundarioNotas")
                    Dim toConvert As Double = row("NotaExame")
                    ' Rounds to a whole number with halves going away from zero, so 12.5 becomes
                    ' 13 and 9.4 becomes 9.
                    Dim novaNota As Double = Math.Round(toConvert, 0, MidpointRounding.AwayFromZero)

                    SQL.X(BdItem.Ident, "UPDATE D_HabilitacoesSecundarioNotas SET NotaExame = @novaNota WHERE PK_HabilitacoesSecundarioNotas = @idToChange", _
                          SQL.Parameter("novaNota", novaNota), _
                          SQL.Parameter("idToChange", idToChange))

                Next

                ' Determine what values equal '01-01-1900'
                Dim dt02 As DataTable = SQL.Q(BdItem.Ident, _
                        "SELECT PK_HabilitacoesSecundarioNotas FROM D_HabilitacoesSecundarioNotas " & _
                        "WHERE DataConclusao = CONVERT(DATETIME, '01-01-1900', 105)", SQL.EmptyParam)
                ' Completion dates stored as 01-01-1900 (style 105 reads dd-mm-yyyy) are set to
                ' NULL one row at a time by key. This query has no JOIN, so grade rows without a
                ' qualification are included.
                For Each row As DataRow In dt02.Rows
                    Dim id As Integer = DataRows.Try(row, "PK_HabilitacoesSecundarioNotas", 0)
                    SQL.X(BdItem.Ident, "UPDATE D_HabilitacoesSecundarioNotas SET DataConclusao = NULL WHERE PK_HabilitacoesSecundarioNotas = @id", SQL.Parameter("id", id))
                Next

            Catch ex As Exception

            End Try

            ' Determine what values greater than 20
            Try
                Dim dt03 As DataTable = SQL.Q(BdItem.Ident, _
                                        "SELECT PK_HabilitacoesSecundarioNotas, NotaExame FROM D_HabilitacoesSecundarioNotas " & _
                                        "JOIN D_HabilitacoesSecundario ON FK_HabilitacoesSecundario = PK_HabilitacoesSecundario " & _
                                        "WHERE IsNumeric(NotaExame) = 1 And NotaExame > 20", SQL.EmptyParam)

                For Each row As DataRow In dt03.Rows
                    Dim idToChange As Integer = row("PK_HabilitacoesSecundarioNotas")
                    Dim toConvert As Integer = row("NotaExame")
                    ' Values above 20 are divided by 10 (floating-point division in VB) and
                    ' rounded half away from zero, so 185 becomes 18.5 and then 19, and 200
                    ' becomes 20.
                    Dim novaNota As Double = Math.Round(toConvert / 10, 0, MidpointRounding.AwayFromZero)

                    SQL.X(BdItem.Ident, "UPDATE D_HabilitacoesSecundarioNotas SET NotaExame = @novaNota WHERE PK_HabilitacoesSecundarioNotas = @idToChange", _
                          SQL.Parameter("novaNota", novaNota), _
                          SQL.Parameter("idToChange", idToChange))

                Next

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Removes grade rows whose FK_HabilitacoesSecundario matches no qualification, detected by
        ''' the LEFT JOIN returning a NULL qualification key. If this runs after
        ''' ApagaHabilitacoesSemCurso, it also clears the grades of the qualifications that method
        ''' deleted.
        ''' </summary>
        Private Sub ApagaDisciplinasHabilitacoesSemHabilitacao()
            SQL.X(BdItem.Ident, "DELETE D_HabilitacoesSecundarioNotas " & _
                                "FROM D_HabilitacoesSecundarioNotas " & _
                                "LEFT JOIN D_HabilitacoesSecundario ON FK_HabilitacoesSecundario = PK_HabilitacoesSecundario " & _
                                "WHERE PK_HabilitacoesSecundario IS NULL", SQL.EmptyParam)
        End Sub

        ''' <summary>
        ''' Deletes qualifications whose Fk_Curriculo matches no course. The statement runs on the
        ''' Basico connection, where the course table lives, and reaches the Ident table by
        ''' prefixing it with the Ident database name, so both databases must sit on the same
        ''' server. Grade rows of deleted qualifications remain until
        ''' ApagaDisciplinasHabilitacoesSemHabilitacao runs.
        ''' </summary>
        Private Sub ApagaHabilitacoesSemCurso()
            Dim dbName = SQL.GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)

            SQL.X(BdItem.Basico, "DELETE " & dbName & ".dbo." & DALIDENT.Tables.HabilitacoesSecundario & _
                                 " FROM " & dbName & ".dbo." & DALIDENT.Tables.HabilitacoesSecundario & _
                                 " LEFT JOIN " & DALENSINOBASICO.Tables.Curso & " ON " & DALENSINOBASICO.Curso.Columns.Pk_Curso & " = " & HabilitacoesSecundario.Columns.Fk_Curriculo & _
                                 " WHERE PK_Curso IS NULL", _
                                 SQL.EmptyParam)

        End Sub

        ''' <summary>
        ''' Returns at most one anomaly per student. The turma argument only fills the anomaly
        ''' record. identificacoes must contain every student who can be flagged, because ident is
        ''' used without a check.
        ''' </summary>
        Public Function GetTransicoes(turma As Turma, identificacoes As List(Of IdentAluno)) As List(Of RegistoDeValidacao)
            Dim listaAnomalias As New List(Of RegistoDeValidacao)

            Dim alunoS As New AlunoService
            Dim secundarioS As New SecundarioService

            ' Logs for all qualifications are loaded in one query and sorted by log key
            ' descending, so the Find below returns the highest-keyed log for each qualification.
            Dim ids = listaHabilitacoes.Select(Function(x) x.Pk_HabilitacoesSecundario).Distinct().ToList()
            Dim logs As List(Of HabilitacoesSecundario_Log) = New HabilitacoesSecundario_LogCollection().Where(HabilitacoesSecundario_Log.Columns.Fk_HabilitacoesSecundario, SubSonic.Comparison.In, ids).Load().GetList
            logs = (From x In logs Order By x.Pk_HabilitacoesSecundario_Log Descending).ToList

            For Each habilitacao In listaHabilitacoes
                Dim id_aluno As Integer = habilitacao.Fk_Aluno
                Dim id_habilitacao As Integer = habilitacao.Pk_HabilitacoesSecundario

                Dim notas As DTOHabilitacoesSecundario = alunoS.DaHabilitacoesSecundario(id_aluno, habilitacao.Fk_Curriculo)
                Dim ident As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = id_aluno)

                Dim anomaliaExistente As RegistoDeValidacao

                anomaliaExistente = listaAnomalias.Find(Function(x) x.IdentAluno.Pk_IdentAluno = id_aluno)

                ' A student already reported is skipped, so that student's further qualifications
                ' are neither checked nor saved.
                If anomaliaExistente IsNot Nothing Then Continue For

                Dim log As HabilitacoesSecundario_Log = logs.Find(Function(x) x.Fk_HabilitacoesSecundario = id_habilitacao)

                ' Without a log there is nothing to compare against, so the computed flags are
                ' stored directly.
                If log Is Nothing Then
                    ' The same grades are tested against the year list {14} for Transita10Ano and
                    ' against {14, 15} for Transita11Ano.
                    Dim atualTransita10Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14})
                    Dim atualTransita11Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14, 15})

                    habilitacao.Transita10Ano = atualTransita10Ano
                    habilitacao.Transita11Ano = atualTransita11Ano

                    habilitacao.Save()
                Else
                    Dim atualTransita10Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14})
                    Dim atualTransita11Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14, 15})

                    ' Or, unlike OrElse, evaluates both comparisons. If either flag differs from
                    ' the logged current value, the student is reported and the record is left
                    ' unsaved.
                    If (atualTransita10Ano <> log.ValorActualTransita10Ano) Or (atualTransita11Ano <> log.ValorActualTransita11Ano) Then
                        listaAnomalias.Add(New RegistoDeValidacao(ident.Nome, ident.NumeroProcesso, turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.AlunosComTransicoesErradas))
                    Else
                        ' When both flags agree with the log, the computed values are written back
                        ' and saved.
                        habilitacao.Transita10Ano = atualTransita10Ano
                        habilitacao.Transita11Ano = atualTransita11Ano

                        habilitacao.Save()
                    End If
                End If


            Next
            Return listaAnomalias
        End Function

        ''' <summary>
        ''' Performs the same recalculation as GetTransicoes without reporting anything. Here logs
        ''' are sorted by DataHora ascending, so Find picks the earliest-timed log per
        ''' qualification. Only qualifications without a log are saved. When a log exists, the
        ''' comparison leads to no action and the record stays unchanged.
        ''' </summary>
        Private Sub CalculaTransicoes()

            Dim alunoS As New AlunoService
            Dim secundarioS As New SecundarioService

            Dim ids = listaHabilitacoes.Select(Function(x) x.Pk_HabilitacoesSecundario).Distinct().ToList()
            Dim logs As List(Of HabilitacoesSecundario_Log) = New HabilitacoesSecundario_LogCollection().Where(HabilitacoesSecundario_Log.Columns.Fk_HabilitacoesSecundario, SubSonic.Comparison.In, ids).Load().GetList
            logs = (From x In logs Order By x.DataHora).ToList

            For Each habilitacao In listaHabilitacoes
                Dim id_aluno As Integer = habilitacao.Fk_Aluno
                Dim id_habilitacao As Integer = habilitacao.Pk_HabilitacoesSecundario

                Dim notas As DTOHabilitacoesSecundario = alunoS.DaHabilitacoesSecundario(id_aluno, habilitacao.Fk_Curriculo)
                Dim log As HabilitacoesSecundario_Log = logs.Find(Function(x) x.Fk_HabilitacoesSecundario = id_habilitacao)

                If log Is Nothing Then
                    Dim atualTransita10Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14})
                    Dim atualTransita11Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14, 15})

                    habilitacao.Transita10Ano = atualTransita10Ano
                    habilitacao.Transita11Ano = atualTransita11Ano

                    habilitacao.Save()
                Else
                    Dim atualTransita10Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14})
                    Dim atualTransita11Ano As Boolean = secundarioS.CalculaTransicaoDeAno(notas.Lista_Notas, habilitacao.Fk_Curriculo, New List(Of Integer) From {14, 15})

                    If (atualTransita10Ano <> log.ValorActualTransita10Ano) Or (atualTransita11Ano <> log.ValorActualTransita11Ano) Then
                    Else
                    End If
                End If


            Next
        End Sub

        ''' <summary>
        ''' Sets CodigoInternoCurso on the given students' qualifications from the matching C_Curso
        ''' row, using only courses with FK_NivelEnsino 5 and CursoOficial 1. Qualifications whose
        ''' code is already one of the listed values are excluded by the query.
        ''' </summary>
        Private Sub PreencheCodigoInterno(lAluno As List(Of IdentAluno))
            Dim pk As IEnumerable(Of Integer) = lAluno.Distinct(IdentAluno.Columns.Pk_IdentAluno)

            ' Courses are read from Basico and qualifications from Ident, so the two are matched
            ' in memory rather than through a SQL join.
            Dim dtCursos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "SELECT Codigo_Interno, PK_Curso FROM C_Curso WHERE FK_NivelEnsino = 5 AND CursoOficial = 1", SQL.EmptyParam)
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, _
                                        "SELECT PK_HabilitacoesSecundario, FK_Curriculo FROM D_HabilitacoesSecundario WHERE FK_Aluno IN " & UtilService.BuildIN(pk, "") & _
                                        " AND (CodigoInternoCurso IS NULL OR CodigoInternoCurso NOT IN (278, 279, 280, 281, 613, 614, 615, 616, 635, 636, 637, 638, 697, 698, 699, 700))", SQL.EmptyParam)

            Dim sqlBuilder As String = ""

            For Each row As DataRow In dt.Rows
                ' Despite its name, fk_aluno holds the qualification key, and the UPDATE below
                ' targets that key.
                Dim fk_aluno As Integer = DataRows.Try(row, "PK_HabilitacoesSecundario", 0)
                Dim fkCurriculo As Integer = DataRows.Try(row, "FK_Curriculo", 0)

                ' DataTable.Select filters the in-memory course table; a curriculum with no
                ' matching official course is skipped.
                Dim rs() = dtCursos.Select("PK_Curso = " & fkCurriculo)

                If rs.Count = 0 Then Continue For

                Dim codigoInterno As Integer = DataRows.Try(rs(0), "Codigo_Interno", 0)

                ' Updates are joined with ';' and sent as one batch. For example, qualification 42
                ' whose curriculum has code 300 adds "UPDATE D_HabilitacoesSecundario SET
                ' CodigoInternoCurso = 300 WHERE PK_HabilitacoesSecundario = 42;". Both values are
                ' integers, so they are inlined as numeric literals.
                sqlBuilder &= "UPDATE D_HabilitacoesSecundario" & _
                              " SET CodigoInternoCurso = " & codigoInterno & _
                              " WHERE PK_HabilitacoesSecundario = " & fk_aluno & ";"
            Next

            ' Nothing is executed when no qualification needed a code.
            If sqlBuilder <> "" Then
                SQL.X(BdItem.Ident, sqlBuilder, SQL.EmptyParam)
            End If
        End Sub

    End Class
End Namespace
