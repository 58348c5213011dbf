Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports DAL = InovarDal.DALENSINOBASICO

Namespace Faltas
    ''' <summary>
    ''' The students' absences in the non-teaching activities' summaries
    ''' (P_SumariosActividadesNaoLectivasFaltas), as FaltasSumariosNormal gives those of the lessons:
    ''' one DTOAlunoFaltas per student and summary, its absence types in Faltas.
    ''' </summary>
    Public Class FaltasSumariosNaoLetivas

        ''' <summary>
        ''' The absences of the students in the activities between two days (both included), of one
        ''' absence type when given; each row marked as an activity of the class idTurma.
        ''' </summary>
        Public Shared Function GetFaltas(dataInicio As Date, dataFim As Date, idsAlunos As List(Of Integer), idTurma As Integer, aplicacao As MilaLia.Core.Shared.AppItem, idTipoFalta As Integer?) As List(Of DTOAlunoFaltas)
            ' The result stays empty, not Nothing, whenever there is nothing to return.
            Dim res As New List(Of DTOAlunoFaltas)
            ' Without students no query is built, so the In clause always gets at least one id.
            If idsAlunos Is Nothing OrElse Not idsAlunos.Any() Then Return res

            ' Both bounds are cut to the day, and the rows are filtered by student and by the
            ' summary's Data column.
            Dim q = DAL.DB.Select().From(DAL.SumariosActividadesNaoLectivasFalta.Schema) _
                .Where(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_Aluno).In(idsAlunos.Distinct().ToList()) _
                .And(DAL.SumariosActividadesNaoLectivasFalta.Columns.Data).IsBetweenAnd(dataInicio.Date, dataFim.Date)
            ' With no idTipoFalta the query keeps every absence type.
            If idTipoFalta.HasValue Then q = q.And(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_TipoFalta).IsEqualTo(idTipoFalta.Value)
            Dim linhas As List(Of DataRow) = q.ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()
            If Not linhas.Any() Then Return res

            ' The identifications are fetched once for every distinct student in the rows and
            ' keyed by IdAluno; a student missing from them gets an empty name and process 0.
            Dim idents = New GLOBAL_.AlunoService().GetIdentificacoesSimples(linhas.Select(Function(r) r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_Aluno, 0)).Distinct()).ToDictionary(Function(x) x.IdAluno)
            ' This cache holds activity names, so each activity entity is loaded at most once per
            ' call, however many groups share it.
            Dim nomesAtividades As New Dictionary(Of Integer, String)

            ' One DTO per (student, activity summary) pair; each row of the pair becomes one entry
            ' of Faltas.
            For Each grupo In linhas.GroupBy(Function(r) Tuple.Create(r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_Aluno, 0), r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_SumarioActividadeNaoLectiva, 0)))
                ' The first row of the group supplies the activity, day and hours.
                Dim r0 = grupo.First()
                Dim idAtividade As Integer = r0.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_ActividadeNaoLectiva, 0)
                If Not nomesAtividades.ContainsKey(idAtividade) Then nomesAtividades(idAtividade) = New DAL.ActividadesNaoLectiva(idAtividade).Actividade
                Dim ident As DTOAlunoIdentSimples = Nothing
                idents.TryGetValue(grupo.Key.Item1, ident)
                ' The reason is the first positive justification reason among the group's rows, or
                ' 0 when none is set. For example, rows with reasons 0, 4 and 6 give 4, and 0
                ' becomes a Nothing IdMotivoFJ below.
                Dim motivo As Integer = grupo.Select(Function(r) r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_MotivoJustificacaoFalta, 0)).FirstOrDefault(Function(m) m > 0)
                ' FK_Turma is the idTurma given, not a value read from the rows.
                res.Add(New DTOAlunoFaltas With {
                    .FK_Aluno = grupo.Key.Item1,
                    .Nome = If(ident Is Nothing, "", ident.Nome),
                    .Processo = If(ident Is Nothing, 0, ident.Processo),
                    .FK_Sumario = grupo.Key.Item2,
                    .FK_Actividade = idAtividade,
                    .NomeDisciplina = nomesAtividades(idAtividade),
                    .Data = r0.Try(Of Date)(DAL.SumariosActividadesNaoLectivasFalta.Columns.Data, Date.MinValue),
                    .HoraInicio = r0.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.HoraInicio, ""),
                    .HoraTermo = r0.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.HoraTermo, ""),
                    .FK_Turma = idTurma,
                    .IsEnabled = True,
                    .IdMotivoFJ = If(motivo > 0, motivo, CType(Nothing, Integer?)),
                    .TipoAtividade = FaltaTipoAtividade.Atividade,
                    .Faltas = grupo.Select(Function(r) New DTOAlunoFaltasBase.DTOFalta With {
                                  .PK_MatriculaFalta = r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Pk_SumariosActividadesNaoLectivasFaltas, 0),
                                  .FK_TipoFalta = r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_TipoFalta, 0)}).ToList()})
            Next
            ' The hours are compared as strings, so within a day the order follows the text of
            ' HoraInicio.
            Return res.OrderBy(Function(x) x.Data).ThenBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.Nome).ToList()
        End Function

        ''' <summary>
        ''' One row per student signed up to the activity (the summary's ", "-separated list), with
        ''' the absences already stored for the summary (none for a summary not yet saved).
        ''' </summary>
        Public Shared Function GetFaltas(idSumario As Integer, alunosInscritos As String, anoLetivo As Integer, idAtividade As Integer, data As Date, horaInicio As String, horaTermo As String, idAtividadeProfessor As Integer, idTurma As Integer) As List(Of DTOAlunoFaltas)
            ' Split on commas, trimmed, non-numeric parts dropped and repeats removed: "12, 7, x,
            ' 12" gives 12 and 7. A Nothing list gives no ids.
            Dim ids As List(Of Integer) = If(alunosInscritos, "").Split(","c).Select(Function(s) s.Trim()).Where(Function(s) IsNumeric(s)).Select(Function(s) CInt(s)).Distinct().ToList()
            Dim res As New List(Of DTOAlunoFaltas)
            ' Without enrolled students nothing is queried.
            If Not ids.Any() Then Return res

            Dim faltas As New Dictionary(Of Integer, List(Of DataRow))
            ' Stored absences exist only for a saved summary, so a summary id of 0 leaves every
            ' student with an empty Faltas.
            If idSumario > 0 Then
                ' Rows are matched on both the summary and the activity, then grouped by student
                ' in the dictionary.
                For Each r As DataRow In DAL.DB.Select().From(DAL.SumariosActividadesNaoLectivasFalta.Schema) _
                        .Where(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_SumarioActividadeNaoLectiva).IsEqualTo(idSumario) _
                        .And(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(idAtividade) _
                        .ExecuteDataSet().Tables(0).Rows
                    Dim idAluno As Integer = r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_Aluno, 0)
                    If Not faltas.ContainsKey(idAluno) Then faltas(idAluno) = New List(Of DataRow)
                    faltas(idAluno).Add(r)
                Next
            End If

            ' The activity name is loaded once and set on every row.
            Dim nomeAtividade As String = New DAL.ActividadesNaoLectiva(idAtividade).Actividade
            ' Rows come from the identifications the service returns, ordered by name, so an
            ' enrolled id it does not return gets no row.
            For Each ident In New GLOBAL_.AlunoService().GetIdentificacoesSimples(ids).OrderBy(Function(x) x.Nome)
                Dim linhas As List(Of DataRow) = Nothing
                faltas.TryGetValue(ident.IdAluno, linhas)
                ' A student with no stored absence gets an empty list, which gives an empty Faltas
                ' and no reason.
                linhas = If(linhas, New List(Of DataRow))
                ' The reason is the first positive justification reason among the student's stored
                ' rows, or 0 when none is set, and 0 becomes a Nothing IdMotivoFJ.
                Dim motivo As Integer = linhas.Select(Function(r) r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_MotivoJustificacaoFalta, 0)).FirstOrDefault(Function(m) m > 0)
                res.Add(New DTOAlunoFaltas With {
                    .FK_Aluno = ident.IdAluno, .Nome = ident.Nome, .Processo = ident.Processo,
                    .FK_Sumario = idSumario, .FK_Actividade = idAtividade, .FK_ProfessorActividade = idAtividadeProfessor,
                    .NomeDisciplina = nomeAtividade, .Data = data.Date, .HoraInicio = horaInicio, .HoraTermo = horaTermo,
                    .FK_Turma = idTurma, .IsEnabled = True, .TipoAtividade = FaltaTipoAtividade.Atividade,
                    .IdMotivoFJ = If(motivo > 0, motivo, CType(Nothing, Integer?)),
                    .Faltas = linhas.Select(Function(r) New DTOAlunoFaltasBase.DTOFalta With {
                                  .PK_MatriculaFalta = r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Pk_SumariosActividadesNaoLectivasFaltas, 0),
                                  .FK_TipoFalta = r.Try(DAL.SumariosActividadesNaoLectivasFalta.Columns.Fk_TipoFalta, 0)}).ToList()})
            Next
            Return res
        End Function

        ''' <summary>
        ''' Whether the teacher may still mark the activity's absences: an administrator always; else
        ''' the summary's hour must lie in the non-teaching summaries' window (the days and minutes
        ''' given) around now.
        ''' </summary>
        Public Shared Function PodeMarcarFaltas(isAdmin As Boolean, aplicacao As MilaLia.Core.Shared.AppItem, modalidade As ModalidadeDeEnsino, data As Date, horaInicio As String, idProfessor As Integer, idAtividade As Integer, idAtividadeProfessor As Integer, idTurma As Integer, idDisciplina As Integer, existe As Boolean, pontualidade As Boolean, numeroMaximoDias As Integer, numeroMaximoMinutos As Integer) As ValidationResult
            If isAdmin Then Return ValidationResult.ValidResult()
            ' Comparing a Date with Nothing tests for the default Date value, so both an unset day
            ' and an activity id of 0 refuse, with the same message.
            If data = Nothing OrElse idAtividade = 0 Then Return ValidationResult.NotValidResult("Não é possível determinar o sumário para os dados indicados")
            ' The lesson start is the day plus horaInicio; existe goes in as the edit flag, and
            ' the school year is taken from the day.
            Return GLOBAL_.SumariosService.VerificaDataValidadeSumarioNaoLectivo(data.Date.AddTime(horaInicio), Date.MinValue, Date.MaxValue.Date, existe, numeroMaximoDias, numeroMaximoMinutos, EnsinoBasico.UtilService.DaAnoLetivo(data))
        End Function

        ''' <summary>
        ''' Stores the absences of each summary given (its students' rows replace those stored, as
        ''' ProfessorService.GravarFaltasSumarioAtividade does); types marked to delete are left out.
        ''' </summary>
        Public Shared Function SaveFaltasSumario(faltas As List(Of DTOAlunoFaltas), user As String, ip As String) As ValidationResult
            ' An empty or missing list is valid and writes nothing.
            If faltas Is Nothing OrElse Not faltas.Any() Then Return ValidationResult.ValidResult()
            Dim svc As New EnsinoBasico.ProfessorService()
            ' Rows sharing summary, activity, day, hours and teacher activity are saved together
            ' in one service call per group.
            For Each sumario In faltas.GroupBy(Function(f) Tuple.Create(f.FK_Sumario, f.FK_Actividade, f.Data.Date, f.HoraInicio, f.HoraTermo, f.FK_ProfessorActividade))
                ' The check runs group by group, so groups handled before a group without a
                ' summary have already been saved when this message is returned.
                If sumario.Key.Item1 = 0 Then Return ValidationResult.NotValidResult("O sumário tem de ser gravado antes das faltas.")
                ' Per student, the distinct types that are neither marked to delete nor 0. For
                ' example, types 1 (marked to delete), 4, 4 and 0 give [4]. A student with only
                ' deletions maps to an empty list.
                Dim dFaltas = sumario.GroupBy(Function(f) f.FK_Aluno).ToDictionary(Function(g) g.Key, Function(g) g.SelectMany(Function(f) f.Faltas).Where(Function(x) Not x.ParaApagar AndAlso x.FK_TipoFalta > 0).Select(Function(x) x.FK_TipoFalta).Distinct().ToList())
                ' The arguments go in the service's order: day, start, end, activity, teacher
                ' activity, summary, the map by student, and the caller's label.
                svc.GravarFaltasSumarioAtividade(sumario.Key.Item3, sumario.Key.Item4, sumario.Key.Item5, sumario.Key.Item2, sumario.Key.Item6, sumario.Key.Item1, dFaltas, "FaltasSumariosNaoLetivas", user, ip)
            Next
            Return ValidationResult.ValidResult()
        End Function

        ''' <summary>
        ''' Changes single absences (justifying them): a stored one takes the new type and the
        ''' reason, or goes when marked to delete; a new one is added to its summary.
        ''' </summary>
        Public Shared Function SaveFaltasAlunos(faltas As List(Of DTOAlunoFaltas), user As String, ip As String) As ValidationResult
            If faltas Is Nothing OrElse Not faltas.Any() Then Return ValidationResult.ValidResult()
            ' The user and ip stamp is built once and handed to every Save below.
            Dim by As String = BriteRix.DAL.UtilService.BuildBy(user, ip, 50)
            For Each aluno In faltas
                For Each f In aluno.Faltas
                    If f.PK_MatriculaFalta > 0 Then
                        ' A stored entry marked to delete is removed by its key and nothing else
                        ' is done for it.
                        If f.ParaApagar Then
                            DAL.SumariosActividadesNaoLectivasFalta.Delete(f.PK_MatriculaFalta)
                            Continue For
                        End If
                        Dim linha As New DAL.SumariosActividadesNaoLectivasFalta(f.PK_MatriculaFalta)
                        ' A key that loads no stored row is skipped.
                        If linha.IsNew Then Continue For
                        linha.Fk_TipoFalta = f.FK_TipoFalta
                        ' With no reason given on the student row, the stored reason is left as it
                        ' was.
                        If aluno.IdMotivoFJ.HasValue Then linha.Fk_MotivoJustificacaoFalta = aluno.IdMotivoFJ.Value
                        linha.Save(by)
                    ElseIf Not f.ParaApagar AndAlso f.FK_TipoFalta > 0 AndAlso aluno.FK_Sumario > 0 Then
                        ' The new row takes its day, activity, student, summary and hours from the
                        ' student row.
                        Dim linha As New DAL.SumariosActividadesNaoLectivasFalta With {
                            .Data = aluno.Data.Date, .Fk_ActividadeNaoLectiva = aluno.FK_Actividade, .Fk_Aluno = aluno.FK_Aluno,
                            .Fk_SumarioActividadeNaoLectiva = aluno.FK_Sumario, .HoraInicio = aluno.HoraInicio, .HoraTermo = aluno.HoraTermo,
                            .Fk_TipoFalta = f.FK_TipoFalta}
                        If aluno.IdMotivoFJ.HasValue Then linha.Fk_MotivoJustificacaoFalta = aluno.IdMotivoFJ.Value
                        linha.Save(by)
                    End If
                Next
            Next
            ' The result is valid whatever was written or skipped.
            Return ValidationResult.ValidResult()
        End Function

    End Class
End Namespace
