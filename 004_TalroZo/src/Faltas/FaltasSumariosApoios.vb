Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports DAL = InovarDal.DALENSINOBASICO

Namespace Faltas
    ''' <summary>
    ''' The students' absences in the support lessons, as FaltasSumariosNormal gives those of the
    ''' lessons: the regular ones on A_SumarioFaltaApoioIndividual through ProfessorServiceNovoLayout,
    ''' the vocational ones through ProfissionalApoiosService.
    ''' </summary>
    Public Class FaltasSumariosApoios

        ''' <summary>
        ''' The regular support absences of the students between two days (both included), of one
        ''' absence type when given; one row per student and support summary.
        ''' </summary>
        Public Shared Function GetFaltasRegular(anoLetivo As Integer, dataInicio As Date, dataFim As Date, idsAlunos As List(Of Integer), idTipoFalta As Integer?) As List(Of DTOAlunoFaltas)
            ' The result stays empty, not Nothing, whenever there is nothing to return.
            Dim res As New List(Of DTOAlunoFaltas)
            ' Without students no query is built, so the In clause below always gets at least one
            ' id.
            If idsAlunos Is Nothing OrElse Not idsAlunos.Any() Then Return res

            ' Both bounds are cut to the day, so the range runs from the start of dataInicio's day
            ' to dataFim's date.
            Dim q = DAL.DB.Select().From(DAL.SumarioFaltaApoioIndividual.Schema) _
                .Where(DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(idsAlunos.Distinct().ToList()) _
                .And(DAL.SumarioFaltaApoioIndividual.Columns.DataFalta).IsBetweenAnd(dataInicio.Date, dataFim.Date)
            ' With no idTipoFalta the query keeps every absence type.
            If idTipoFalta.HasValue Then q = q.And(DAL.SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta).IsEqualTo(idTipoFalta.Value)
            Dim linhas = q.ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()
            If Not linhas.Any() Then Return res

            ' The identifications are fetched in one call for all distinct students in the rows
            ' and keyed by IdAluno; a student with no identification later gets an empty name and
            ' process 0.
            Dim idents = New GLOBAL_.AlunoService().GetIdentificacoesSimples(linhas.Select(Function(r) r.Try(DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno, 0)).Distinct()).ToDictionary(Function(x) x.IdAluno)
            ' The subjects are loaded once for all distinct subject ids, and each group below
            ' looks its subject up by id.
            Dim disciplinas = EnsinoBasico.UtilService.HashDisciplinas(linhas.Select(Function(r) r.Try(DAL.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, 0)).Distinct().ToList())

            ' One DTO per (student, support summary) pair, and each row of the pair becomes one
            ' entry of Faltas. For example, student 7 with two rows on summary 12, of types 1 and
            ' 5, gives one DTO whose Faltas holds two entries.
            For Each grupo In linhas.GroupBy(Function(r) Tuple.Create(r.Try(DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno, 0), r.Try(DAL.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio, 0)))
                ' The group's first row supplies the subject, day and hours for the whole DTO.
                Dim r0 = grupo.First()
                Dim idDisciplina As Integer = r0.Try(DAL.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, 0)
                ' TryGetValue leaves disc as Nothing for an unknown subject, which the name below
                ' turns into just " (Apoio)".
                Dim disc As DAL.Disciplina = Nothing
                disciplinas.TryGetValue(idDisciplina, disc)
                Dim ident As DTOAlunoIdentSimples = Nothing
                idents.TryGetValue(grupo.Key.Item1, ident)
                res.Add(New DTOAlunoFaltas With {
                    .FK_Aluno = grupo.Key.Item1,
                    .Nome = If(ident Is Nothing, "", ident.Nome),
                    .Processo = If(ident Is Nothing, 0, ident.Processo),
                    .FK_Sumario = grupo.Key.Item2,
                    .FK_Disciplina = idDisciplina,
                    .NomeDisciplina = If(disc Is Nothing, "", disc.NomeExtenso) & " (Apoio)",
                    .Data = r0.Try(Of Date)(DAL.SumarioFaltaApoioIndividual.Columns.DataFalta, Date.MinValue),
                    .HoraInicio = r0.Try(DAL.SumarioFaltaApoioIndividual.Columns.HoraInicio, ""),
                    .HoraTermo = r0.Try(DAL.SumarioFaltaApoioIndividual.Columns.HoraTermo, ""),
                    .IsEnabled = True,
                    .TipoAtividade = FaltaTipoAtividade.Apoio,
                    .Modalidade = ModalidadeDeEnsino.Regular,
                    .Faltas = grupo.Select(Function(r) New DTOAlunoFaltasBase.DTOFalta With {
                                  .PK_MatriculaFalta = r.Try(DAL.SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual, 0),
                                  .FK_TipoFalta = r.Try(DAL.SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta, 0)}).ToList()})
            Next
            ' The hours are compared as strings, so the order within a day follows the text of
            ' HoraInicio.
            Return res.OrderBy(Function(x) x.Data).ThenBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.Nome).ToList()
        End Function

        ''' <summary>
        ''' The students of the teacher's support groups in the subject for one support lesson, each
        ''' with the absences of that lesson's summary (none while it has no summary): the vocational
        ''' ones by the lesson period, the regular ones by the start hour. With ordenar, by name.
        ''' </summary>
        Public Shared Function GetFaltas(aplicacao As MilaLia.Core.Shared.AppItem, anoLetivo As Integer, soAlunosEmApoio As Boolean, idProfessor As Integer, idDisciplina As Integer, data As Date, horaInicio As String, horaTermo As String, idTempoLectivo As Integer, gruposApoio As IEnumerable(Of String), ordenar As Boolean) As List(Of DTOAlunoFaltas)
            Dim res As New List(Of DTOAlunoFaltas)
            ' A Nothing group list counts as empty, and blank or repeated group names are dropped,
            ' so each group is read once.
            Dim grupos = If(gruposApoio, New List(Of String)).Where(Function(g) Not String.IsNullOrWhiteSpace(g)).Distinct().ToList()
            If Not grupos.Any() Then Return res

            If aplicacao = MilaLia.Core.Shared.AppItem.Profissional Then
                ' The summary keys of all the groups are fetched in one call, as a map from group
                ' name to summary id.
                Dim pks = GLOBAL_.Profissional.ProfissionalApoiosService.Get_PksSumariosGruposApoios(idProfessor, idDisciplina, grupos, data, idTempoLectivo)
                Dim svc As New GLOBAL_.Profissional.ProfissionalApoiosService()
                For Each grupo In grupos
                    Dim idSumario As Integer = 0
                    ' A group with no summary keeps idSumario at 0, and its students are still
                    ' listed.
                    pks.TryGetValue(grupo, idSumario)
                    ' The service already returns DTOAlunoFaltas rows; only the activity type,
                    ' modality, lesson time and enabled flag are set on them here.
                    For Each a In svc.DaListaAlunosEmApoioIndividuaisParaFalta_MultiplasFaltas(idDisciplina, idProfessor, grupo, anoLetivo, idSumario, data, idTempoLectivo, soAlunosEmApoio)
                        a.TipoAtividade = FaltaTipoAtividade.Apoio
                        a.Modalidade = ModalidadeDeEnsino.Profissional
                        a.FK_TempoLetivo = idTempoLectivo
                        a.IsEnabled = True
                        res.Add(a)
                    Next
                Next
            Else
                Dim sumarios As New EnsinoBasico.SumariosService()
                Dim svc As New EnsinoBasico.ProfessorServiceNovoLayout()
                For Each grupo In grupos
                    ' The regular summary is found by teacher, subject, group, day and start hour.
                    Dim idSumario As Integer = sumarios.Get_SumarioApoioIndividual(idProfessor, idDisciplina, grupo, data, horaInicio).PK_SumarioApoio
                    ' Its key goes straight into the student listing.
                    For Each f In svc.DaListaAlunosEmApoioIndividuaisParaFalta(idDisciplina, idProfessor, grupo, anoLetivo, idSumario)
                        Dim dto As New DTOAlunoFaltas With {
                            .FK_Aluno = f.FK_Aluno, .Nome = f.Nome, .FK_Disciplina = idDisciplina, .FK_Sumario = idSumario,
                            .Data = data.Date, .HoraInicio = horaInicio, .HoraTermo = horaTermo,
                            .FK_SituacaoMatricula = f.IdSituacao, .AbreviaturaSituacaoMatricula = f.AbreviaturaSituacao, .Terminado = f.Terminado,
                            .IsEnabled = True, .TipoAtividade = FaltaTipoAtividade.Apoio, .Modalidade = ModalidadeDeEnsino.Regular}
                        ' A student row carries at most one stored absence, and it is added only
                        ' when that absence has a key; otherwise Faltas stays as the DTO created
                        ' it.
                        If f.PK_SumarioFaltaApoio > 0 Then dto.Faltas.Add(New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = f.PK_SumarioFaltaApoio, .FK_TipoFalta = f.FK_TipoFalta})
                        res.Add(dto)
                    Next
                Next
            End If

            ' Without ordenar the rows keep their group order, and within each group the order the
            ' services returned.
            If ordenar Then res = res.OrderBy(Function(x) x.Nome).ToList()
            Return res
        End Function

        ''' <summary>
        ''' Stores the absences given (a type marked to delete, or type 0, goes): the vocational ones
        ''' by ProfissionalApoiosService, the regular ones by ProfessorServiceNovoLayout; an absence
        ''' needs its support summary. False when any row has no summary.
        ''' </summary>
        Public Shared Function SaveFaltas(aplicacao As MilaLia.Core.Shared.AppItem, faltas As List(Of DTOAlunoFaltas), user As String, ip As String) As Boolean
            ' An empty or missing list counts as saved.
            If faltas Is Nothing OrElse Not faltas.Any() Then Return True
            ' The check runs before anything is written, so one row without a summary that still
            ' holds a live absence (not marked to delete, type above 0) stops the whole save. Rows
            ' without a summary whose entries are all deletions or type 0 pass.
            If faltas.Any(Function(f) f.FK_Sumario = 0 AndAlso f.Faltas.Any(Function(x) Not x.ParaApagar AndAlso x.FK_TipoFalta > 0)) Then Return False

            If aplicacao = MilaLia.Core.Shared.AppItem.Profissional Then
                ' For the vocational path each DTO is copied into a DTOAlunoFaltasApoio, and its
                ' Faltas list, delete marks included, is handed over as it is.
                Dim lista = faltas.Select(Function(f)
                                              Dim a As New DTOAlunoFaltasApoio(f.FK_Aluno, f.Nome, f.FK_Disciplina, f.Data, f.FK_Sumario, f.FK_SituacaoMatricula, f.AbreviaturaSituacaoMatricula, f.HoraInicio, f.HoraTermo, f.Terminado)
                                              a.FK_TempoLetivo = f.FK_TempoLetivo
                                              a.Faltas = f.Faltas
                                              Return a
                                          End Function).ToList()
                ' The vocational save reports True whatever the service does with the list.
                Call New GLOBAL_.Profissional.ProfissionalApoiosService().GravaListaAlunosEmApoioIndividualParaFalta_MultiplasFaltas(lista)
                Return True
            End If

            Dim regulares As New List(Of BriteRix.DALDTOs.DTOSumarioFaltaApoio)
            For Each f In faltas
                For Each x In f.Faltas
                    ' A new entry (key 0) that is marked to delete or has no type has nothing
                    ' stored behind it, so it is skipped.
                    If x.PK_MatriculaFalta = 0 AndAlso (x.ParaApagar OrElse x.FK_TipoFalta = 0) Then Continue For
                    ' A stored entry marked to delete is sent with type 0 and its key. For
                    ' example, key 33 marked to delete becomes a DTOSumarioFaltaApoio with key 33
                    ' and type 0.
                    regulares.Add(New BriteRix.DALDTOs.DTOSumarioFaltaApoio(x.PK_MatriculaFalta, f.FK_Aluno, f.Nome, If(x.ParaApagar, 0, x.FK_TipoFalta), f.FK_Disciplina, f.Data.Date,
                                                                            f.FK_Sumario, f.FK_SituacaoMatricula, f.AbreviaturaSituacaoMatricula, f.HoraInicio, f.HoraTermo, f.Terminado))
                Next
            Next
            ' All regular rows of every student go in one call, together with user and ip.
            Call New EnsinoBasico.ProfessorServiceNovoLayout().GravaListaAlunosEmApoioIndividualParaFalta(regulares, user, ip)
            Return True
        End Function

        ''' <summary>
        ''' Whether the regular support lesson's absences may still be marked: an administrator
        ''' always; else the lesson's start must lie in the non-teaching summaries' window (the days
        ''' and minutes given) around now.
        ''' </summary>
        Public Shared Function PodeMarcarFaltasRegular(isAdmin As Boolean, dataInicioLectivo As DateTime, idDisciplina As Integer, edicao As Boolean, pontualidade As Boolean, gruposApoio As IEnumerable(Of String), idProfessor As Integer, numeroMaximoDias As Integer, numeroMaximoMinutos As Integer) As ValidationResult
            ' An administrator skips every check.
            If isAdmin Then Return ValidationResult.ValidResult()
            ' Without a support group the summary cannot be identified, so the answer is not valid
            ' with that message.
            If gruposApoio Is Nothing OrElse Not gruposApoio.Any() Then Return ValidationResult.NotValidResult("Não é possível determinar o sumário para os dados indicados")
            ' The check gets the lesson start, open bounds from Date.MinValue to the date of
            ' Date.MaxValue, the edicao flag, the day and minute limits, and the school year
            ' derived from the lesson start.
            Return GLOBAL_.SumariosService.VerificaDataValidadeSumarioNaoLectivo(dataInicioLectivo, Date.MinValue, Date.MaxValue.Date, edicao, numeroMaximoDias, numeroMaximoMinutos, EnsinoBasico.UtilService.DaAnoLetivo(dataInicioLectivo))
        End Function

        ''' <summary>
        ''' Whether the vocational support lesson's absences may still be marked: the check of its
        ''' summary's edit window and address (ProfissionalApoiosService.VerificaPodeEliminarOuEditarSumarioApoio)
        ''' once it has a summary; before that, the lesson's start in the window around now.
        ''' </summary>
        Public Shared Function PodeMarcarFaltasProfissional(isAdmin As Boolean, anoLetivo As Integer, dataInicioLectivo As DateTime, idSumario As Integer, idDisciplina As Integer, pontualidade As Boolean, gruposApoio As IEnumerable(Of String), idProfessor As Integer, idEscola As Integer, numeroMaximoDias As Integer, numeroMaximoMinutos As Integer, usaGamaIPs As Boolean, ip As String) As ValidationResult
            If isAdmin Then Return ValidationResult.ValidResult()
            ' Once the summary exists, the verdict is the summary's own edit check, which also
            ' gets the school, the ip and usaGamaIPs.
            If idSumario > 0 Then
                Return GLOBAL_.Profissional.ProfissionalApoiosService.VerificaPodeEliminarOuEditarSumarioApoio(idSumario, idProfessor, anoLetivo, idEscola, ip, numeroMaximoDias, numeroMaximoMinutos, False, usaGamaIPs)
            End If
            ' Before a summary exists, only the time window is checked, with the edit flag False
            ' and the anoLetivo passed in.
            Return GLOBAL_.SumariosService.VerificaDataValidadeSumarioNaoLectivo(dataInicioLectivo, Date.MinValue, Date.MaxValue.Date, False, numeroMaximoDias, numeroMaximoMinutos, anoLetivo)
        End Function

    End Class
End Namespace
