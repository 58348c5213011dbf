' Reads and saves absences for professional-track classes. It covers three cases: absences tied to
' one lesson summary, a class's absences listed for justification or editing, and one student's
' absence detail in one subject. The summary methods first ask PodeGravarFaltas, which gathers the
' active school year, the class's extra data and the professional configs before delegating the
' decision to FaltasSumariosProfissional. The class-level readers all go through GetFaltasTurma.
' It merges lesson absences with non-teaching activity absences and can cut the list down to one
' teacher's students. Several methods pass a fixed identifier of 1 to the config and school
' lookups.
Imports TalroZo.AppServices.GalmelioApp
Imports TalroZo.AppServices.Models
Imports TalroZo.DALDTOs
Imports TalroZo.Faltas
Imports TalroZo.GalmelioApp
Imports MilaLia.Core.Shared
Namespace AppServices.GalmelioApp
Public Class FaltasProfissional

#Region "Regras"


    ''' <summary>
    ''' Classifies the whole list by its first entry's Modalidade only, so a mixed list follows
    ''' whatever comes first; a null or empty list yields False.
    ''' </summary>
    Shared Function IsFaltasProfissional(faltas As List(Of AlunoFaltas)) As Boolean
        If Not faltas Is Nothing AndAlso faltas.Any Then
            Return faltas.First.Modalidade = ModalidadeDeEnsino.Profissional
        Else
            Return False
        End If
    End Function

#End Region

#Region "Faltas Sumario"

    ''' <summary>
    ''' A null or empty list returns a valid result before the permission check and before any
    ''' write. A denied permission stops the save with a message, and a failed data-layer save
    ''' becomes a not-valid result with its own message.
    ''' </summary>
    Shared Function SaveFaltasSumario(ByVal s As SumarioModel, ByVal faltas As List(Of AlunoFaltas), ByVal user As String, ByVal ip As String, idProf As Integer) As ValidationResult

        If (faltas Is Nothing OrElse Not faltas.Any) Then Return ValidationResult.ValidResult()
        If Not PodeGravarFaltas(s, ip) Then Return ValidationResult.NotValidResult("Não é possível gravar as faltas.")

        Dim faltasDto = AlunoFaltas.ToDTOAlunoFaltas(faltas)
        Dim idGalmelio As Integer = 1
        ' These professional configs supply the absence-limit notification setting, the yearly
        ' total mode, the portaria type, the time-based summary flag and the curricular-year flag
        ' that the save needs.
        Dim configs = GalmelioAppHelper.GetConfigsProfissional(idGalmelio)

        Dim sucesso As Boolean = FaltasSumariosProfissional.SaveFaltasBySumario(faltasDto, user, "WebApi", ip, idGalmelio, idProf, configs.ConfigNotificacoesLimiteFaltas, configs.ConfigTotalFaltasPorAnoLectivo, configs.ConfigTipoMXPortaria235, configs.SumariosPorHoraInicioFim, configs.AnoCurricular123, ip)

        Dim msg As String = ""
        If Not sucesso Then msg = "Não foi possível gravar as faltas."

        Return New ValidationResult(sucesso, msg)
    End Function

    ''' <summary>
    ''' Always returns a valid result. Permission does not block reading; it only turns the rows
    ''' read-only when marking is not allowed.
    ''' </summary>
    Shared Function GetFaltasSumario(s As SumarioModel, ip As String) As ValidationResult(Of List(Of AlunoFaltas))

        Dim faltas As New List(Of AlunoFaltas)
        Dim idEscola As Integer = 1
        Dim configsProfissional = GalmelioAppHelper.GetConfigsProfissional(idEscola)
        Dim ordenarPorProcesso As Boolean = configsProfissional.NumPautaTurmaProcesso
        ' Calls the four-argument overload so the configs already loaded here are reused instead
        ' of fetched again.
        Dim pode As Boolean = PodeGravarFaltas(s, ip, configsProfissional, idEscola)

        Dim faltasSumariosDto = FaltasSumariosProfissional.GetFaltasBySumario(s.Id, s.FK_OfertaTurno, s.FK_Professor, s.FK_Turma, s.FK_Disciplina, s.IdModulo, s.FK_TempoLectivo, s.DataSumario, s.HoraInicio, s.HoraTermo, s.SumarioAulasConjuntas, s.GetOfertaTurnoAsTuple, ordenarPorProcesso)

        ' Passes the permission negated, so a summary that cannot be marked yields rows flagged as
        ' not editable.
        faltas = AlunoFaltas.FromDTOAlunoFaltas(faltasSumariosDto, Not pode, "")

        Return ValidationResult(Of List(Of AlunoFaltas)).ValidResult(faltas)

    End Function

    ''' <summary>
    ''' Overload for callers that have no configs yet; it loads them with the fixed school id and
    ''' defers to the full check.
    ''' </summary>
    Private Shared Function PodeGravarFaltas(ByVal s As SumarioModel, ip As String) As Boolean
        Dim idEscola As Integer = 1
        Dim configsProfissional = GalmelioAppHelper.GetConfigsProfissional(idEscola)
        Return PodeGravarFaltas(s, ip, configsProfissional, idEscola)
    End Function

    ''' <summary>
    ''' The decision combines the active school year, the class's DTEditaFaltas value and
    ''' ConfigSumariosDCPodeMexer with the summary's identifiers, times, subject type and shift
    ''' number. The three literal flags are passed positionally as False, True, False.
    ''' </summary>
    Private Shared Function PodeGravarFaltas(ByVal s As SumarioModel, ip As String, configs As GalmelioAppConfigsProfissional, idEscola As Integer) As Boolean

        Dim intAnoLectivo = GLOBAL_.AnoLetivoService.GetAnoLectivoAtivo(idEscola, ModalidadeDeEnsino.Profissional, AppItem.Profissionais)
        Dim dadosExtraTurmaService = New DadosExtraTurmaProfissionalService

        Dim dadosExtraTurma = dadosExtraTurmaService.Get(Of GalmelioDal.DataStructRegular.ConfigTurmaAluno)(s.FK_Turma)
        Dim dtEditaFaltas = dadosExtraTurma.DTEditaFaltas

        Dim configPodeMexer = configs.ConfigSumariosDCPodeMexer

        Return FaltasSumariosProfissional.PodeMarcarFaltas(s.Id, s.FK_Professor, s.FK_Turma, s.FK_Disciplina, s.FK_OfertaTurno, s.DataSumario, False, True, False, idEscola, intAnoLectivo, dtEditaFaltas, configPodeMexer, s.HoraInicio, s.HoraTermo, s.FK_TipoDisciplina, s.NumeroTurno, ip)

    End Function

#End Region
#Region "Faltas Turma"

    ''' <summary>
    ''' Lesson absences are added first when aulas is set. Activity absences then need student ids,
    ''' and the teacher filter runs last over the combined list.
    ''' </summary>
    Friend Shared Function GetFaltasTurma(anoLetivo As Integer, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, aulas As Boolean, atividades As Boolean, apoios As Boolean, apenasAnoLetivo As Boolean, ordemNaturalModulos As Boolean, idMatricula As Integer?, ip As String, idProf As Integer, apenasAlunosProf As Boolean) As List(Of DTOAlunoFaltas)

        Dim lstFaltas As New List(Of DTOAlunoFaltas)

        If (aulas) Then

            Dim faltasAulas = FaltasSumariosProfissional.GetFaltas(dataInicio, dataFim, idTurma, apenasAnoLetivo, ordemNaturalModulos, idMatricula)
            lstFaltas.AddRange(faltasAulas)

        End If

        ' Returning here avoids the student-id lookup when only lesson absences were requested.
        If (Not atividades AndAlso Not apoios) Then Return lstFaltas

        Dim idsAlunos As New List(Of Integer)
        ' Without an enrollment id every student of the class is used; with one, only the single
        ' student behind that enrollment.
        If idMatricula Is Nothing Then
            idsAlunos = GLOBAL_.TurmaService.GetIdsAlunosRegularProfissional(idTurma, aplicacao)
        Else
            idsAlunos.Add(GLOBAL_.TurmaService.GetIdAlunoRegularProfissional(aplicacao, idMatricula.Value))
        End If

        If (atividades) Then

            Dim faltasAtividades = FaltasSumariosNaoLetivas.GetFaltas(dataInicio, dataFim, idsAlunos, idTurma, aplicacao, Nothing)
            lstFaltas.AddRange(faltasAtividades)

        End If

        If (apoios) Then

        End If

        ' Skipped for an empty list to save the service call. For example, if the teacher's
        ' students are 5 and 7, an absence of student 9 is removed.
        If lstFaltas.Any AndAlso apenasAlunosProf Then
            Dim alunosProfessor = AlunosService.GetAlunosTurmaProfessor(aplicacao, idTurma, idProf, False)

            Dim idsAlunosProfessor As New HashSet(Of Integer)(alunosProfessor.Select(Function(x) x.FK_Aluno).Distinct)

            lstFaltas.RemoveAll(Function(x) Not idsAlunosProfessor.Contains(x.FK_Aluno))

        End If

        Return lstFaltas

    End Function

    ''' <summary>
    ''' Only an admin or the class director gets data; anyone else gets a not-valid result carrying
    ''' the empty list. Rows are never narrowed to the teacher's own students here.
    ''' </summary>
    Shared Function GetFaltasTurmaJustificar(isAdmin As Boolean, idProf As Integer, anoLetivo As Integer, inicioPeriodoAtivo As Date, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, aulas As Boolean, atividades As Boolean, apoios As Boolean, idMatricula As Integer?, ip As String) As ValidationResult(Of List(Of AlunoFaltas))

        Dim ret As New List(Of AlunoFaltas)

        Dim isDT As Boolean = (New BriteRix.DAL.TurmaService()).VerificaDirectorTumaDaTurma(idTurma, idProf)

        Dim podeEditar As Boolean = isAdmin

        If (isDT) Then podeEditar = True

        If Not podeEditar Then Return ValidationResult(Of List(Of AlunoFaltas)).NotValidResult("O utilizador não tem permissões para aceder a esta funcionalidade.", ret)

        Dim configsRegular = GalmelioAppHelper.GetConfigsRegular(AppItem.Profissionais)
        Dim podeTodosPeriodos = configsRegular.DTPodeJustificarFaltasTodosPeriodos

        Dim configs = GalmelioAppHelper.GetConfigsProfissional(AppItem.Profissionais)

        Dim apenasAnoLetivo As Boolean = True

        ' Admins always see beyond the school year; a class director does only when
        ' DTPodeJustificarFaltasTodosPeriodos is on; everyone else stays within the year.
        If isAdmin Then
            apenasAnoLetivo = False

        ElseIf isDT AndAlso podeTodosPeriodos Then
            apenasAnoLetivo = False

        End If

        ' For example, a director limited to the active period who asks to start a month before
        ' that period starts has the start moved up to the period start; a later start is left
        ' unchanged.
        If isDT AndAlso Not podeTodosPeriodos AndAlso dataInicio.Date < inicioPeriodoAtivo.Date Then
            'Como o DT apenas pode aceder a disciplinas a que lecciona, inplica que não posso retornar faltas Anteriores ao inicio do Período Ativo
            dataInicio = inicioPeriodoAtivo
        End If

        Dim faltasDto = GetFaltasTurma(anoLetivo, idTurma, aplicacao, dataInicio, dataFim, aulas, atividades, apoios, apenasAnoLetivo, configs.ConfigOrdemNAturalModulos, idMatricula, ip, idProf, False)

        For Each f In faltasDto

            ' Non-justifiable absences are dropped before conversion, so permissions are only
            ' computed for candidates.
            If Not InovarApp.FaltasHelper.IsFaltaJustificavel(f) Then Continue For

            Dim falta As AlunoFaltas = AlunoFaltas.FromDTOAlunoFaltas(f, False, "", "")

            InovarApp.FaltasRegular.SetPermissoesEdicao(falta, podeEditar, isAdmin, isDT, podeTodosPeriodos, inicioPeriodoAtivo)

            ' Rows disabled by SetPermissoesEdicao are left out, so the result holds only absences
            ' the user can justify.
            If falta.IsEnabled Then  ret.Add(falta)
        Next

        Return ValidationResult(Of List(Of AlunoFaltas)).ValidResult(ret)

    End Function

    ''' <summary>
    ''' Unlike the justification reader, there is no permission gate: every caller gets rows, and
    ''' the edit rights decide what can be changed. All rows are returned whether enabled or not.
    ''' </summary>
    Shared Function GetFaltasTurmaEdicao(isAdmin As Boolean, idProf As Integer, anoLetivo As Integer, inicioPeriodoAtivo As Date, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, tiposFaltaObrigatorios As List(Of Integer), aulas As Boolean, atividades As Boolean, apoios As Boolean, ip As String) As ValidationResult(Of List(Of AlunoFaltas))

        Dim ret As New List(Of AlunoFaltas)

        Dim isDT As Boolean = (New BriteRix.DAL.TurmaService()).VerificaDirectorTumaDaTurma(idTurma, idProf)

        Dim configsRegular = GalmelioAppHelper.GetConfigsRegular(AppItem.Profissionais)
        Dim podeTodosPeriodos = configsRegular.DTPodeJustificarFaltasTodosPeriodos

        Dim configs = GalmelioAppHelper.GetConfigsProfissional(AppItem.Profissionais)

        Dim apenasAnoLetivo As Boolean = True

        If isAdmin Then
            apenasAnoLetivo = False

        ElseIf isDT AndAlso podeTodosPeriodos Then
            apenasAnoLetivo = False

        End If

        ' Users who are neither admins nor the class director see only the students they teach.
        Dim faltasDto = GetFaltasTurma(anoLetivo, idTurma, aplicacao, dataInicio, dataFim, aulas, atividades, apoios, apenasAnoLetivo, configs.ConfigOrdemNAturalModulos, Nothing, ip, idProf, Not isDT AndAlso Not isAdmin)

        ' Teachers who are neither admin nor director still receive their students' rows, but with
        ' editing denied.
        Dim podeEditar As Boolean = isAdmin OrElse isDT

        For Each f In faltasDto
            Dim falta As AlunoFaltas = AlunoFaltas.FromDTOAlunoFaltas(f, False, "", "")

            ' Runs before SetPermissoesEdicao, so any types added here exist when permissions are
            ' applied to the row.
            falta.AddTiposFaltaQueNaoExistam(tiposFaltaObrigatorios)

            InovarApp.FaltasRegular.SetPermissoesEdicao(falta, podeEditar, isAdmin, isDT, podeTodosPeriodos, inicioPeriodoAtivo)

            ret.Add(falta)
        Next

        Return ValidationResult(Of List(Of AlunoFaltas)).ValidResult(ret)

    End Function

    ''' <summary>
    ''' No permission check happens here, in contrast with the summary save. A null or empty list is
    ''' a valid no-op, and the rows go to UpdateFaltas rather than the summary save path.
    ''' </summary>
    Shared Function SaveFaltasTurma(ByVal faltas As List(Of AlunoFaltas), ByVal user As String, ByVal ip As String) As ValidationResult

        If (faltas Is Nothing OrElse Not faltas.Any) Then Return ValidationResult.ValidResult()

        Dim faltasDto = AlunoFaltas.ToDTOAlunoFaltas(faltas)

        Dim sucesso As Boolean = FaltasSumariosProfissional.UpdateFaltas(faltasDto, user, "WebApi", ip)

        Dim msg As String = ""
        If Not sucesso Then msg = "Não foi possível gravar as faltas."

        Return New ValidationResult(sucesso, msg)
    End Function

    ''' <summary>
    ''' The class id is the first argument to the active-year lookup. The start falls back to today
    ''' when the year's start is the default date (year 1). The end is today unless the year has a
    ''' real end, not the fixed sentinel, that lies after today. Example: a year still running ends
    ''' the range at its end date, and a year already over ends it today.
    ''' </summary>
    Friend Shared Function GetDatasParaFaltasDetalhesAlunoDisciplina(idTurma As Integer) As Tuple(Of Date, Date)

        Dim anoLetivoAtivo = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(idTurma, ModalidadeDeEnsino.Profissional, AppItem.Profissionais)

        Dim dataInicio As Date = Date.Now.Date
        If anoLetivoAtivo.Inicio.Year <> 1 Then dataInicio = anoLetivoAtivo.Inicio

        Dim dataFim As Date = Date.Now.Date
        If anoLetivoAtivo.Termo.Date <> New Date(1900, 1, 1) AndAlso anoLetivoAtivo.Termo.Date > dataFim.Date Then dataFim = anoLetivoAtivo.Termo.Date

        Return Tuple.Create(dataInicio, dataFim)

    End Function

    ''' <summary>
    ''' Wraps the single enrollment in a one-item list for the discriminated query. The query uses
    ''' the yearly-total and natural-module-order configs plus the date range above, and each
    ''' returned DTO is mapped to a FaltaAlunoDetalhe.
    ''' </summary>
    Shared Function GetFaltasDetalhesAlunoDisciplina(dados As TalroZo.AppServices.Models.TotaisDeFaltas.DadosParaDetalhes) As List(Of FaltaAlunoDetalhe)
        Dim idEscola As Integer = 1
        Dim configs = GalmelioAppHelper.GetConfigsProfissional(idEscola)

        Dim datas = GetDatasParaFaltasDetalhesAlunoDisciplina(dados.IdTurma)

        Dim dataInicio As Date = datas.Item1
        Dim dataFim As Date = datas.Item2

        Dim faltasService As New BriteRix.DAL.FaltasService

        Dim faltasProf = faltasService.DaListaFaltasAlunoDisciplinaDiscriminado(idEscola, dados.IdTurma, {dados.IdMatricula}.ToList, dados.IdDisciplina, dataInicio, dataFim, configs.ConfigTotalFaltasPorAnoLectivo, dados.IdComponenteFormacao, configs.ConfigOrdemNAturalModulos, 0, 0, False)
        Return faltasProf.Select(Function(f) FaltaAlunoDetalhe.FromDTO(f)).ToList
    End Function

#End Region
End Class
End Namespace
