Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace API.Recorrente
    ''' <summary>
    ''' The recurrent-education absences (the recurrent database's M_LinhaMatriculaFalta, one per
    ''' enrolment line and day, and its M_TempoTipoFalta, one per lesson period and type), as the
    ''' teachers' app reads and changes them.
    ''' </summary>
    Public Class RecorrenteFaltasService

        ''' <summary>
        ''' The class's absences between two days (both included), of one enrolment when given: one
        ''' row per student, subject and day, its period absences in Faltas.
        ''' </summary>
        Public Shared Function GetFaltas(idTurma As Integer, idMatricula As Integer?, dataInicio As Date, dataFim As Date) As List(Of DTOAlunoFaltas)
            Dim res As New List(Of DTOAlunoFaltas)
            ' Without the recurrent subsystem the empty list comes back and the recurrent database
            ' is never queried.
            If Not SubSistema.TemRecorrente Then Return res

            ' The inner join to M_TempoTipoFalta yields one row per period absence, so a day's
            ' absence with no period rows does not appear at all.
            Dim consulta As String = "SELECT lmf.PK_LinhaMatriculaFalta, lmf.DataFalta, lm.PK_LinhaMatricula, lm.FK_Matricula, m.FK_Aluno, mc.FK_Disciplina, d.NomeExtenso, ttf.PK_TempoTipoFalta, ttf.FK_TipoFalta, ttf.Tempo" &
                " FROM M_LinhaMatriculaFalta lmf" &
                " JOIN M_TempoTipoFalta ttf ON ttf.FK_LinhaMatriculaFalta = lmf.PK_LinhaMatriculaFalta" &
                " JOIN M_LinhaMatricula lm ON lm.PK_LinhaMatricula = lmf.FK_LinhaMatricula" &
                " JOIN M_Matricula m ON m.PK_Matricula = lm.FK_Matricula" &
                " JOIN M_OfertaTurno ot ON ot.PK_OfertaTurno = lm.FK_OfertaTurno" &
                " JOIN M_OfertaCurricular oc ON oc.PK_OfertaCurricular = ot.FK_OfertaCurricular" &
                " JOIN C_MatrizCurricular mc ON mc.PK_MatrizCurricular = oc.FK_MatrizCurricular" &
                " JOIN C_Disciplina d ON d.PK_Disciplina = mc.FK_Disciplina" &
                " WHERE oc.FK_Turma = @turma AND lmf.DataFalta >= @de AND lmf.DataFalta < @ate" &
                If(idMatricula.HasValue, " AND lm.FK_Matricula = @matricula", "")
            ' The upper bound is the day after dataFim, compared with a strict "<". Absences
            ' anywhere in the last day therefore count even if DataFalta carries a time: Monday to
            ' Wednesday reads everything from Monday 00:00 up to, but not including, Thursday
            ' 00:00.
            Dim ps As New List(Of System.Data.SqlClient.SqlParameter) From {SQL.Parameter("turma", idTurma), SQL.Parameter("de", dataInicio.Date), SQL.Parameter("ate", dataFim.Date.AddDays(1))}
            If idMatricula.HasValue Then ps.Add(SQL.Parameter("matricula", idMatricula.Value))
            Dim linhas = SQL.Q(BdItem.Recorrente, consulta, ps.ToArray()).Rows.Cast(Of DataRow)().ToList()
            If Not linhas.Any() Then Return res

            ' One call fetches names and process numbers for all distinct students. A student it
            ' does not return keeps an empty name and process 0.
            Dim idents = New GLOBAL_.AlunoService().GetIdentificacoesSimples(linhas.Select(Function(r) r.Try("FK_Aluno", 0)).Distinct()).ToDictionary(Function(x) x.IdAluno)
            ' Grouping by the day's absence row turns the period rows back into one entry per line
            ' and day. The subject, date and lesson period are read from the group's first row.
            For Each grupo In linhas.GroupBy(Function(r) r.Try("PK_LinhaMatriculaFalta", 0))
                Dim r0 = grupo.First()
                Dim ident As DTOAlunoIdentSimples = Nothing
                idents.TryGetValue(r0.Try("FK_Aluno", 0), ident)
                ' Each DTOFalta carries the period row's key (PK_TempoTipoFalta) in
                ' PK_MatriculaFalta, and that key is what UpdateFaltas later updates or deletes.
                res.Add(New DTOAlunoFaltas With {
                    .FK_Aluno = r0.Try("FK_Aluno", 0),
                    .Nome = If(ident Is Nothing, "", ident.Nome),
                    .Processo = If(ident Is Nothing, 0, ident.Processo),
                    .FK_Matricula = r0.Try("FK_Matricula", 0),
                    .FK_LinhaMatricula = r0.Try("PK_LinhaMatricula", 0),
                    .FK_Disciplina = r0.Try("FK_Disciplina", 0),
                    .NomeDisciplina = r0.Try("NomeExtenso", ""),
                    .Data = r0.Try(Of Date)("DataFalta", Date.MinValue),
                    .FK_Turma = idTurma,
                    .FK_TempoLetivo = r0.Try("Tempo", 0),
                    .IsEnabled = True,
                    .Modalidade = ModalidadeDeEnsino.Recorrente,
                    .TipoAtividade = FaltaTipoAtividade.Aula,
                    .Faltas = grupo.Select(Function(r) New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = r.Try("PK_TempoTipoFalta", 0), .FK_TipoFalta = r.Try("FK_TipoFalta", 0)}).ToList()})
            Next
            ' Results are sorted by day and then by name, whatever the query's row order.
            Return res.OrderBy(Function(x) x.Data).ThenBy(Function(x) x.Nome).ToList()
        End Function

        ''' <summary>
        ''' Applies the changes: a stored period absence takes its new type or goes when marked to
        ''' delete; a new one is added under the line's absence of that day (created when missing),
        ''' on the row's lesson period. False when the database refuses.
        ''' </summary>
        Public Shared Function UpdateFaltas(faltas As List(Of DTOAlunoFaltas)) As Boolean
            ' A null or empty list counts as done, with nothing written.
            If faltas Is Nothing OrElse Not faltas.Any() Then Return True
            Try
                For Each aluno In faltas
                    For Each f In aluno.Faltas
                        ' A positive key means a stored period row. Clearing its type to 0 deletes
                        ' it, just as ParaApagar does.
                        If f.PK_MatriculaFalta > 0 Then
                            If f.ParaApagar OrElse f.FK_TipoFalta = 0 Then
                                SQL.X(BdItem.Recorrente, "DELETE FROM M_TempoTipoFalta WHERE PK_TempoTipoFalta = @id", SQL.Parameter("id", f.PK_MatriculaFalta))
                            Else
                                SQL.X(BdItem.Recorrente, "UPDATE M_TempoTipoFalta SET FK_TipoFalta = @tipo WHERE PK_TempoTipoFalta = @id", SQL.Parameter("tipo", f.FK_TipoFalta), SQL.Parameter("id", f.PK_MatriculaFalta))
                            End If
                        ElseIf Not f.ParaApagar AndAlso f.FK_TipoFalta > 0 AndAlso aluno.FK_LinhaMatricula > 0 Then
                            ' Finds the line's absence for the day by comparing dates only, so a
                            ' stored time of day does not stop the match. If several rows share
                            ' that day, TOP 1 picks one of them.
                            Dim idFalta As Integer = SQL.S(Of Integer)(BdItem.Recorrente,
                                "SELECT TOP 1 PK_LinhaMatriculaFalta FROM M_LinhaMatriculaFalta WHERE FK_LinhaMatricula = @linha AND CONVERT(date, DataFalta) = @dia",
                                SQL.Parameter("linha", aluno.FK_LinhaMatricula), SQL.Parameter("dia", aluno.Data.Date))
                            ' The insert and SCOPE_IDENTITY run in one batch, so the key returned
                            ' is that of the row just inserted.
                            If idFalta = 0 Then
                                idFalta = SQL.S(Of Integer)(BdItem.Recorrente,
                                    "INSERT INTO M_LinhaMatriculaFalta (FK_LinhaMatricula, DataFalta) VALUES (@linha, @dia); SELECT CAST(SCOPE_IDENTITY() AS INT)",
                                    SQL.Parameter("linha", aluno.FK_LinhaMatricula), SQL.Parameter("dia", aluno.Data.Date))
                            End If
                            ' Every new period absence of an entry goes on that entry's
                            ' FK_TempoLetivo. New items with type 0, marked to delete, or with no
                            ' line are skipped.
                            SQL.X(BdItem.Recorrente, "INSERT INTO M_TempoTipoFalta (FK_LinhaMatriculaFalta, FK_TipoFalta, Tempo) VALUES (@falta, @tipo, @tempo)",
                                  SQL.Parameter("falta", idFalta), SQL.Parameter("tipo", f.FK_TipoFalta), SQL.Parameter("tempo", aluno.FK_TempoLetivo))
                        End If
                    Next
                Next
                ' A day's absence left without period absences goes too.
                For Each idLinha In faltas.Select(Function(x) x.FK_LinhaMatricula).Where(Function(x) x > 0).Distinct()
                    ' Runs once per distinct line after all changes. It removes every empty day
                    ' row of that line, not only those of the days just changed.
                    SQL.X(BdItem.Recorrente, "DELETE FROM M_LinhaMatriculaFalta WHERE FK_LinhaMatricula = @linha AND NOT EXISTS (SELECT 1 FROM M_TempoTipoFalta t WHERE t.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta)",
                          SQL.Parameter("linha", idLinha))
                Next
                Return True
            Catch ex As System.Data.SqlClient.SqlException
                ' Statements run one at a time with no transaction here, so on False those before
                ' the failing one stay applied. Exceptions other than SqlException are not caught.
                Return False
            End Try
        End Function

    End Class
End Namespace
