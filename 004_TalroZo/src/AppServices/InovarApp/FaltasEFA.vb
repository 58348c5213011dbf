' Loads, validates and saves student absences for two kinds of class: adult-education lesson
' summaries, where absence is recorded as a time of day within the lesson, and recurring classes,
' where absences are read, edited, justified and totalled per subject through the recurring-class
' API. Summary saves go through a fixed order: guard checks, then validation of every enabled row
' into a separate list, and only then persistence. Reads build one view model per student and mark
' rows as editable or not, with a message explaining why not. Per-subject totals flag subjects
' over the absence limit.
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared

Namespace AppServices.InovarApp

Public Class FaltasEFA

    ''' <summary>
    ''' An empty or null list returns success straight away, before the summary or class is checked.
    ''' Otherwise the summary must already be stored (non-zero Id) and its class must not be closed.
    ''' </summary>
    Public Shared Function SaveFaltasSumario(s As Models.SumarioModel, faltas As List(Of Models.AlunoFaltas), user As String, ip As String) As ValidationResult
        If faltas Is Nothing OrElse Not faltas.Any Then
            Return ValidationResult.ValidResult()
        End If

        If s.Id = 0 Then
            Return ValidationResult.NotValidResult("Não é possível gravar ausências sem um sumário guardado.")
        End If

        Dim t = EFAFactory.GetTurmaById(s.FK_Turma)
        If t.Termo Then
            Return ValidationResult.NotValidResult("Não é possível alterar ausências porque a turma está encerrada.")
        End If

        Dim service As New EducacaoFormacaoAdultos.SumarioService

        Dim aGravar As New List(Of Models.AlunoFaltas)

        ' Validation runs over the whole list before anything is written. If any row fails,
        ' nothing is saved and the first error message is returned.
        Dim r = ValidaDadosFaltas(s, faltas, aGravar)
        If Not r.IsValid Then
            Return r
        End If

        Return SaveFaltasSemValidacoes(s, aGravar, service, user)

    End Function

    ''' <summary>
    ''' Only enabled rows are checked and collected into aGravar; disabled rows are left out of the
    ''' save entirely. Each accepted row's EfaAusencia is replaced by the normalised value from
    ''' ValidaHoraAusencia.
    ''' </summary>
    Private Shared Function ValidaDadosFaltas(s As Models.SumarioModel, faltas As List(Of Models.AlunoFaltas), ByRef aGravar As List(Of Models.AlunoFaltas)) As ValidationResult

        ' Lesson length is end minus start. A lesson that crosses midnight gives a negative span,
        ' so 24 hours are added: 23:00 to 01:30 gives -21:30, which becomes 02:30.
        Dim terminoDia = (s.Termo - s.Inicio)
        If terminoDia < TimeSpan.Zero Then
            terminoDia = terminoDia.Add(New TimeSpan(24, 0, 0))
        End If

        For Each f In faltas
            If Not f.IsEnabled Then
                Continue For
            End If

            Dim r = EducacaoFormacaoAdultos.SumarioService.ValidaHoraAusencia(f.EfaAusencia, terminoDia)
            If Not r.IsValid Then
                Return ValidationResult.NotValidResult(r.Message)
            End If

            f.EfaAusencia = r.ResultObject

            aGravar.Add(f)

        Next
        Return ValidationResult.ValidResult()
    End Function

    ''' <summary>
    ''' Writes each row with no further checks, so callers must validate first. An existing IdFalta
    ''' or a new one is passed as given, and the result is always success.
    ''' </summary>
    Private Shared Function SaveFaltasSemValidacoes(s As Models.SumarioModel, faltas As List(Of Models.AlunoFaltas), service As EducacaoFormacaoAdultos.SumarioService, user As String) As ValidationResult
        For Each f In faltas
            service.GuardaAusencia(f.IdFalta, s.Id, f.IdAluno, f.EfaAusencia, user)
        Next
        Return ValidationResult.ValidResult()
    End Function

    ''' <summary>
    ''' A summary that has not been saved yet (Id 0) yields an empty but valid list. Otherwise every
    ''' row starts as editable unless the class is closed, and per-student conditions below can then
    ''' disable it.
    ''' </summary>
    Public Shared Function GetFaltasSumario(s As Models.SumarioModel, ip As String) As ValidationResult(Of List(Of Models.AlunoFaltas))

        Dim r As New List(Of Models.AlunoFaltas)

        If s.Id = 0 Then
            Return ValidationResult(Of List(Of Models.AlunoFaltas)).ValidResult(r)
        End If

        'Carrega alunos que frequentam o módulo do sumário
        Dim t = EFAFactory.GetTurmaById(s.FK_Turma)
        Dim isEditable = Not t.Termo

        Dim service As New EducacaoFormacaoAdultos.SumarioService
        Dim alunos = service.PreencheAlunos(s.FK_Turma, s.Id, s.Inicio)

        'Calcula os nomes reduzidos
        Dim nomes = alunos.GroupBy(Function(x) x.Fk_aluno).ToDictionary(Function(x) x.Key, Function(z) z.First.Nome)
        Dim utilService As New GLOBAL_.UtilService()
        Dim nomesRedutidos = utilService.ReduzNomesMantendoDiferencasEntreEles(nomes)

        'Verifica se tem de verificar o termo das faltas ao modulo
        Dim verificaTermoDeF = EducacaoFormacaoAdultos.DiversosService.IsSumariosPorDisciplina()

        ' The lesson length is recomputed inside the loop for each student, because the absence
        ' time is subtracted from it further down.
        For Each f In alunos

            Dim termoPrev = (s.Termo - s.Inicio)
            If termoPrev < TimeSpan.Zero Then
                termoPrev = termoPrev.Add(New TimeSpan(24, 0, 0))
            End If
            Dim ausencia = f.Ausencia
            ' With no absence recorded, the student is present for the whole lesson. Otherwise the
            ' absence is read as a time of day and subtracted: a 02:30 lesson with absence 01:00
            ' gives presence 01:30.
            If ausencia = "" Then
                ausencia = "00:00"
            Else
                Dim ini = CDate(f.Ausencia)
                termoPrev = termoPrev - New TimeSpan(ini.Hour, ini.Minute, ini.Second)
            End If
            ' EfaFalta marks a full absence, which is when the remaining presence is exactly zero
            ' minutes.
            Dim m As New Models.AlunoFaltas With {
                .IdFalta = f.Pk_Ausencia,
                .IdAluno = f.Fk_aluno,
                .Processo = f.Processo,
                .Ordem = f.Ordem,
                .Nome = f.Nome,
                .NomeReduzido = nomesRedutidos.Try(f.Fk_aluno),
                .IdSumario = s.Id,
                .EfaAusencia = ausencia,
                .EfaPresenca = termoPrev.ToString("hh\:mm"),
                .EfaFalta = (termoPrev.TotalMinutes = 0),
                .EfaJustificada = f.Justificada,
                .EfaMatriculado = f.Matriculado,
                .IsEnabled = isEditable
                }
            ' Disable reasons are checked in priority order, so only the first matching message is
            ' shown: justified, then not enrolled, then finished or certified. Certification
            ' counts only when summaries are not kept per subject.
            If m.IsEnabled Then

                If f.Justificada Then
                    m.DisabledMessage = "O(a) aluno(a) já tem uma falta justificada e não pode ser editada."
                    m.IsEnabled = False
                ElseIf Not f.Matriculado Then
                    m.DisabledMessage = "A situação do(a) aluno(a) não permite a marcação de faltas."
                    m.IsEnabled = False
                ElseIf f.Terminou OrElse (Not verificaTermoDeF AndAlso f.Certificado) Then
                    m.DisabledMessage = "O aluno(a) já foi certificado(a) a este módulo ou tem uma data de conclusão do curso pelo que não é possível a marcação de faltas."
                    m.IsEnabled = False
                End If
            End If

            m.Faltas = New List(Of Models.Falta)()
            r.Add(m)
        Next
        Return ValidationResult(Of List(Of Models.AlunoFaltas)).ValidResult(r)
    End Function

    ''' <summary>
    ''' The list covers every enrolment in the class for the date range, since no enrolment filter
    ''' is passed. Missing mandatory absence types are added to each row before edit permissions are
    ''' set, and editing is allowed for admins or the class director.
    ''' </summary>
    Public Shared Function GetFaltasTurmaEdicao(isAdmin As Boolean, idProf As Integer, inicioPeriodoAtivo As Date, idTurma As Integer, dataInicio As Date, dataFim As Date, tiposFaltaObrigatorios As List(Of Integer)) As ValidationResult(Of List(Of Models.AlunoFaltas))

        Dim result As New List(Of Models.AlunoFaltas)()

        Dim isDirTurma = API.Turmas.TurmaRegularService.IsDiretorTurma(idProf, AppItem.Recorrente, idTurma)

        ' The current-period flag is always true here, so edit permissions depend only on the
        ' other arguments and the active-period start.
        Dim isCurrentPeriodoAccess = True 'N faz sentido passar tb quando s/ o TP ativo

        Dim faltas = API.Recorrente.RecorrenteFaltasService.GetFaltas(idTurma, Nothing, dataInicio, dataFim)

        Dim canEdit = isAdmin OrElse isDirTurma

        For Each falta In faltas

            Dim old = Models.AlunoFaltas.FromDTOAlunoFaltas(falta, False, "", "")
            old.AddTiposFaltaQueNaoExistam(tiposFaltaObrigatorios)
            FaltasRegular.SetPermissoesEdicao(old, canEdit, isAdmin, isDirTurma, isCurrentPeriodoAccess, inicioPeriodoAtivo)

            result.Add(old)

        Next

        Return ValidationResult(Of List(Of Models.AlunoFaltas)).ValidResult(result)

    End Function

    ''' <summary>
    ''' Converts the view models back to DTOs and hands them to the API in one call. A false result
    ''' becomes a failed ValidationResult with a generic message.
    ''' </summary>
    Public Shared Function SaveFaltasTurma(faltas As List(Of Models.AlunoFaltas)) As ValidationResult
        If faltas Is Nothing OrElse Not faltas.Any Then
            Return ValidationResult.ValidResult()
        End If

        Dim list = Models.AlunoFaltas.ToDTOAlunoFaltas(faltas)

        Dim r = API.Recorrente.RecorrenteFaltasService.UpdateFaltas(list)

        Dim msg As String = ""
        If Not r Then
            msg = "Não foi possível gravar as faltas."
        End If

        Return New ValidationResult(r, msg)
    End Function

    ''' <summary>
    ''' Unlike the editing read, this rejects users who are neither admin nor class director before
    ''' loading anything, and it returns an empty list with the error.
    ''' </summary>
    Public Shared Function GetFaltasTurmaJustificar(isAdmin As Boolean, idProf As Integer, inicioPeriodoAtivo As Date, idTurma As Integer, dataInicio As Date, dataFim As Date, idMatricula As Integer?) As ValidationResult(Of List(Of Models.AlunoFaltas))

        Dim result As New List(Of Models.AlunoFaltas)()

        Dim isDirTurma = API.Turmas.TurmaRegularService.IsDiretorTurma(idProf, AppItem.Recorrente, idTurma)

        Dim canEdit = isAdmin OrElse isDirTurma

        If Not canEdit Then
            Dim msg = "O utilizador não tem permissões para aceder a esta funcionalidade."
            Return ValidationResult(Of List(Of Models.AlunoFaltas)).NotValidResult(msg, result)
        End If


        Dim isCurrentPeriodoAccess = True 'N faz sentido passar tb quando s/ o TP ativo

        Dim faltas = API.Recorrente.RecorrenteFaltasService.GetFaltas(idTurma, idMatricula, dataInicio, dataFim)

        ' Only records whose absences are all of type 1 are offered for justifying, as defined in
        ' FaltasHelper.IsFaltaJustificavel. A record with no absence entries also passes that
        ' check.
        For Each falta In faltas
            If Not FaltasHelper.IsFaltaJustificavel(falta) Then
                Continue For
            End If

            Dim old = Models.AlunoFaltas.FromDTOAlunoFaltas(falta, False, "", "")
            FaltasRegular.SetPermissoesEdicao(old, canEdit, isAdmin, isDirTurma, isCurrentPeriodoAccess, inicioPeriodoAtivo)

            ' Rows that the permission rules disable are dropped rather than shown read-only.
            If old.IsEnabled Then
                result.Add(old)
            End If

        Next

        Return ValidationResult(Of List(Of Models.AlunoFaltas)).ValidResult(result)

    End Function

    ''' <summary>
    ''' Resolves the enrolment and cycle-1 settings, and counts absences up to today. The
    ''' class-director flag is passed as checkLimiteFaltas, so limit icons are computed only when
    ''' the teacher directs the class.
    ''' </summary>
    Public Shared Function GetTotaisFaltasAlunoDisciplinas(idProf As Integer, idaluno As Integer, idTurma As Integer, anoLetivo As Integer, inicio1p As Date, fim3p As Date) As List(Of Models.TotaisDeFaltas)
        Dim aluService As New RecorrenteService.Services.AlunoService
        Dim matService As New RecorrenteService.Services.MatriculaService
        Dim turService As New RecorrenteService.Services.TurmaService

        Dim idMatricula = matService.DaIDMatriculaAluno(idaluno, idTurma)
        Dim configuracoes As New InovarRecorrenteDAL.DAL.Configuracao(1)
        Dim diaLimite = Date.Now.Date

        Dim isDirTurma = New RecorrenteService.Services.TurmaService().VerificaDirectorTumaDaTurma(idTurma, idProf)

        Return GetTotaisFaltasAlunoDisciplinas(idTurma, idaluno, idMatricula, diaLimite, anoLetivo, inicio1p, fim3p, configuracoes.TotalFaltasPorAnoLectivo, isDirTurma)
    End Function

    Public Shared Function GetTotaisFaltasAlunoDisciplinas(idTurma As Integer, idAluno As Integer, idMAtricula As Integer, diaLimite As Date, anoLetivo As Integer, inicio1p As Date, fim3p As Date, TotalFaltasPorAnoLectivo As Boolean, checkLimiteFaltas As Boolean) As List(Of Models.TotaisDeFaltas)
        Dim result As New List(Of Models.TotaisDeFaltas)

        Dim idCiclo = 1

        Dim faltasService As New RecorrenteService.Services.FaltasService

        'Totais de faltas
        Dim faltas = faltasService.PreencheFaltasAlunoTurma(diaLimite, idAluno, idMAtricula, idTurma, anoLetivo, TotalFaltasPorAnoLectivo)

        ' When there are no rows, or every row has subject status "NF", the result is empty. If at
        ' least one row has another status, all rows are returned, "NF" ones included.
        If faltas Is Nothing OrElse Not faltas.Any(Function(x) Not x.SitDisciplina = "NF") Then
            Return result
        End If

        'Verifica alunos que ultrapassaram o limite de faltas
        Dim alunos = RecorrenteAPIService.GetAlunosParaLimiteFaltas(idCiclo, idTurma, TotalFaltasPorAnoLectivo, inicio1p, fim3p)

        ' Lista de disciplinas que excederam o limite de faltas
        Dim disciplinasExcedeuLimiteFaltas As New List(Of Integer)()
        ' The subjects over the limit come from this student's entry in the API result. When the
        ' check is off or the student is not listed, the list stays empty and no subject is
        ' flagged.
        If checkLimiteFaltas Then
            If alunos IsNot Nothing Then
                Dim dto = alunos.Find(Function(x) x.FK_Aluno = idAluno)
                If dto IsNot Nothing Then
                    disciplinasExcedeuLimiteFaltas = dto.Lista_Disciplinas
                End If
            End If
        End If

        For Each falta In faltas

            Dim tot = Enumerable.Max(New Integer() {falta.FaltaI - falta.Faltas_RecuperaI, 0})
            Dim mostraIcon = Models.TipoPercentagemFaltas.Nenhum

            ' Only Excedeu or Nenhum is ever set here. The half-limit level from FaltasHelper is
            ' not used in this method.
            If checkLimiteFaltas Then
                If disciplinasExcedeuLimiteFaltas.Contains(falta.IDDisciplina) Then
                    mostraIcon = Models.TipoPercentagemFaltas.Excedeu
                End If
            End If

            Dim d As New Models.TotaisDeFaltasItem(falta.Disciplina, falta.FaltaI, falta.FaltaJ, falta.FaltaM, falta.FaltaD, 0, 0, falta.Faltas_RecuperaI, falta.Faltas_RecuperaJ, falta.FaltaMx, "", mostraIcon, True)

            Dim f = Models.TotaisDeFaltas.FromAulaRecorrente(idTurma,
                                                             falta.IDDisciplina,
                                                             idMAtricula,
                                                             d)

            result.Add(f)
        Next

        Return result

    End Function

    ''' <summary>
    ''' Detail rows run from the start of the active school year for the class up to today, using
    ''' cycle-1 settings to decide whether the count is per school year.
    ''' </summary>
    Public Shared Function GetFaltasDetalhesAlunoDisciplina(dados As Models.TotaisDeFaltas.DadosParaDetalhes) As List(Of Models.FaltaAlunoDetalhe)

        Dim idCiclo = 1
        Dim configuracoes As New InovarRecorrenteDAL.DAL.Configuracao(idCiclo)
        Dim anoLectivoComLimites = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(dados.IdTurma, ModalidadeDeEnsino.Recorrente, AppItem.Recorrente)
        Dim inicio1p = anoLectivoComLimites.Inicio
        Dim fim3p = Date.Now.Date

        Dim faltasService As New RecorrenteService.Services.FaltasService
        Dim faltasDetalhe = faltasService.DaListaFaltasAlunoDisciplinaDiscriminado(dados.IdMatricula, dados.IdDisciplina, inicio1p, fim3p, configuracoes.TotalFaltasPorAnoLectivo)
        Return faltasDetalhe.Select(Function(f) Models.FaltaAlunoDetalhe.FromDTO(f)).ToList()
    End Function
End Class

End Namespace
