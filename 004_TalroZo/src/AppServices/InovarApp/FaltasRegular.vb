Imports System.Collections.Generic
Imports TalroZo.DALDTOs
Imports TalroZo.Faltas
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Collections

Namespace AppServices.InovarApp

    ''' <summary>
    ''' Shared helpers that read, flag for editing and save absence records, either for one lesson
    ''' summary or for a whole class over a date range; reads funnel through GetFaltasTurma or
    ''' FaltasSumariosNormal, and saves funnel through ValidaDadosFaltas and then
    ''' SaveFaltasSemValidacoes.
    ''' </summary>
    Public Class FaltasRegular
        Const MSG_FaltaPeriodoPassado = "Esta falta pertence a um período anterior e não pode ser editada."
        Const MSG_SemPermissoes = "Esta falta não pode ser editada."
        ''' <summary>
        ''' Declared as a Shared field rather than a Const because String.Concat with
        ''' Environment.NewLine is not a constant expression; it is shown on entries locked by an
        ''' existing type 3 absence.
        ''' </summary>
        Private Shared MSG_FaltaFD As String = String.Concat("Já existe uma falta disciplinar, que não pode ser alterada.", Environment.NewLine, "Para fazê-lo, deve contactar-se o administrador de sistema.")

        ''' <summary>
        ''' Converts the models to DTOs and saves them with no data or permission checks of its own,
        ''' so every public caller must run ValidaDadosFaltas first; the regular configuration is
        ''' read on each call and its VeSeAlunoJaTemSumario flag is handed to the save.
        ''' </summary>
        Private Shared Function SaveFaltasSemValidacoes(faltas As List(Of TalroZo.AppServices.Models.AlunoFaltas), user As String, ip As String) As ValidationResult
            Dim dtoFaltas = AppServices.Models.AlunoFaltas.ToDTOAlunoFaltas(faltas)

            Dim saveOK = FaltasSumariosNormal.SaveFaltas(dtoFaltas, user, ip, GalmelioApp.GalmelioAppHelper.GetConfigsRegular(1).VeSeAlunoJaTemSumario)
            Dim msg = ""
            ' Only a failed save carries a message; a successful one returns an empty message with
            ' IsValid True.
            If (Not saveOK) Then
                msg = "Não foi possível gravar as faltas."
            End If

            Return New ValidationResult(saveOK, msg)
        End Function

        ''' <summary>
        ''' A Nothing or empty list counts as valid, so an empty batch still reaches the save;
        ''' otherwise one incomplete record rejects the whole batch, with nothing saved.
        ''' </summary>
        Private Shared Function ValidaDadosFaltas(faltas As List(Of Models.AlunoFaltas)) As ValidationResult
            If (faltas Is Nothing OrElse Not faltas.Any()) Then
                Return ValidationResult.ValidResult()
            End If

            ' A record is incomplete if any of the five ids is 0, Data equals Nothing, or either
            ' time is blank or whitespace; for example HoraTermo "  " fails even when all ids are
            ' set.
            Dim faltasInComplete = faltas.Any(Function(x) x.IdAluno = 0 OrElse
                    x.IdDisciplina = 0 OrElse
                    x.IdLinhaMatricula = 0 OrElse
                    x.IdMatricula = 0 OrElse
                    x.IdTurma = 0 OrElse
                    x.Data = Nothing OrElse
                    String.IsNullOrWhiteSpace(x.HoraInicio) OrElse
                    String.IsNullOrWhiteSpace(x.HoraTermo))
            If (faltasInComplete) Then Return ValidationResult.NotValidResult("Dados de faltas a gravar incorrectos!")

            Return ValidationResult.ValidResult()
        End Function

        ''' <summary>
        ''' Always returns a valid result: lacking permission does not turn into an error here, it
        ''' only makes the returned models read-only.
        ''' </summary>
        Public Shared Function GetFaltas(sumario As AppServices.Models.SumarioModel, ip As String) As ValidationResult(Of List(Of AppServices.Models.AlunoFaltas))
            Dim faltasModels = New List(Of AppServices.Models.AlunoFaltas)

            ' Checked before the fetch, so the same permission rule used by SaveFaltasSumario
            ' decides whether the screen shows the records as editable.
            Dim canEdit = PodeGravarFaltas(sumario, ip)
            Dim faltas = FaltasSumariosNormal.GetFaltasbySumario(sumario.FK_Turma,
                                                           sumario.FK_Disciplina,
                                                           sumario.FK_OfertaTurno,
                                                           sumario.DataSumario,
                                                           sumario.HoraInicio,
                                                           sumario.HoraTermo,
                                                           sumario.SumarioAulasConjuntas, sumario.GetOfertaTurnoAsTuple(), sumario.IdModulo)

            ' Passes Not canEdit, so a failed permission check yields read-only models; this
            ' replaces the empty list created above.
            faltasModels = Models.AlunoFaltas.FromDTOAlunoFaltas(faltas, Not canEdit, "")

            Return ValidationResult(Of List(Of AppServices.Models.AlunoFaltas)).ValidResult(faltasModels)
        End Function

        ''' <summary>
        ''' Steps run in a fixed order: data validation, then the permission check, then module
        ''' assignment, then the save; the module step changes IdModulo on the caller's own models,
        ''' so the caller sees those values after the call.
        ''' </summary>
        Public Shared Function SaveFaltasSumario(s As AppServices.Models.SumarioModel, faltas As List(Of AppServices.Models.AlunoFaltas), user As String, ip As String) As ValidationResult

            Dim validation = ValidaDadosFaltas(faltas)
            If Not validation.IsValid Then Return validation

            If Not PodeGravarFaltas(s, ip) Then Return ValidationResult.NotValidResult("Não é possível gravar as faltas.")

            'Caso o sumário seja para um módulo de um curso vocacional
            If s.IdModulo > 0 Then
                'Vai obter o Id do Módulo de cada turma, para associar às faltas

                Dim c = s.TurmasAgrupadas.
                        Select(Function(ta) ta.FK_Turma). 'IdTurma
                        Distinct().
                        ToList

                'Caso o sumário seja conjunto não é possível com a estrutura actual vocacional fazer a associação do módulo por aluno,
                'uma vez que o id_aluno é o mesmo
                If (s.EConjunto) AndAlso c.Count > 0 Then
                    ' Looks up the module of each distinct turma for the summary's discipline and
                    ' selected module; a summary that is not conjunto, or that has no grouped
                    ' turmas, takes the Else branch instead.
                    Dim IdsModulos = EnsinoBasico.Vocacional.CursoService.GetHashPkMatrizModuloVocacionalTurmas(c, s.FK_Disciplina, s.IdModulo, 0)
                    'Vai buscar os Ids dos Módulos das turmas conjuntas

                    For Each idT In c
                        'Para Cada Turma obtem o módulo
                        Dim idM As Integer = IdsModulos.Try(idT, 0)

                        'Verifica se é o mesmo id_modulo Que selecionou
                        'Se for o mesmo não vai dar update
                        If idM = s.IdModulo Then Continue For

                        'update para as faltas
                        For Each f In faltas.Where(Function(x) x.IdTurma = idT)
                            ' Example: selected module 5 with turmas 10 and 11; if turma 11 maps
                            ' to 7, its records get IdModulo 7, while turma 10's records, mapped
                            ' to 5, are skipped and keep the IdModulo they arrived with.
                            f.IdModulo = idM
                        Next
                    Next

                Else
                    'caso o sumário não seja um sumário conjunto, o módulo é o mesmo para todos os alunos
                    For Each f In faltas
                        ' Every record is overwritten with the summary's module, whatever IdModulo
                        ' it carried.
                        f.IdModulo = s.IdModulo
                    Next
                End If

            End If

            Return SaveFaltasSemValidacoes(faltas, user, ip)
        End Function

        ''' <summary>
        ''' Asks FaltasSumariosNormal.PodeMarcarFaltas with the summary's date, times, teacher,
        ''' turma, discipline and shift, plus the active school year of the summary's turma; only
        ''' validator.IsValid decides the result.
        ''' </summary>
        Private Shared Function PodeGravarFaltas(s As AppServices.Models.SumarioModel, ip As String) As Boolean

            'ano corrente
            Dim anoCorrente = New EnsinoBasico.AnoLectivoService().GetDatasLimitesDoAnoLectivoAtivo(s.FK_Turma).AnoLectivo

            Dim idTipoSumA = 1 'Sumário de Aula
            ' Starts False and is passed into PodeMarcarFaltas; its value is not read again here.
            Dim canEdit = False

            Dim validator = TalroZo.Faltas.FaltasSumariosNormal.PodeMarcarFaltas(canEdit, s.DataSumario, s.HoraInicio, s.HoraTermo, s.FK_Professor, s.FK_Turma, s.FK_Disciplina, anoCorrente, s.FK_TipoDisciplina, s.NumeroTurno, ip, idTipoSumA)

            Return validator.IsValid
        End Function

        ''' <summary>
        ''' Convenience overload that passes Nothing as idMatricula, so every student of the turma
        ''' is included.
        ''' </summary>
        Public Shared Function GetFaltasTurma(anoLetivo As Integer, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, aulas As Boolean, atividades As Boolean, apoios As Boolean, idTipoFalta As Integer?, ip As String, idProf As Integer, apenasAlunosProf As Boolean) As List(Of DTOAlunoFaltas)
            Return GetFaltasTurma(anoLetivo, idTurma, aplicacao, dataInicio, dataFim, aulas, atividades, apoios, idTipoFalta, Nothing, ip, idProf, apenasAlunosProf)
        End Function

        ''' <summary>
        ''' Appends up to three sources in a fixed order (lesson absences, non-lesson activities,
        ''' student support), so the list order follows that sequence; idTipoFalta is passed through
        ''' to each source unchanged.
        ''' </summary>
        Public Shared Function GetFaltasTurma(anoLetivo As Integer, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, aulas As Boolean, atividades As Boolean, apoios As Boolean, idTipoFalta As Integer?, idMatricula As Integer?, ip As String, idProf As Integer, apenasAlunosProf As Boolean) As List(Of DTOAlunoFaltas)

            Dim listFaltas = New List(Of DTOAlunoFaltas)

            'Faltas de Aula
            If (aulas) Then
                Dim faltasSumarioAula = FaltasSumariosNormal.GetFaltas(dataInicio, dataFim, idTurma, idTipoFalta, idMatricula)
                listFaltas.AddRange(faltasSumarioAula)
            End If

            ' Returns early so the student-id lookup below runs only when activities or support
            ' are requested.
            If (Not atividades AndAlso Not apoios) Then
                Return listFaltas
            End If

            ' With idMatricula set, the list holds that single student's id; otherwise it holds
            ' the ids of all regular and professional students of the turma.
            Dim idAlunos = If(idMatricula.HasValue, New List(Of Integer) From {GLOBAL_.TurmaService.GetIdAlunoRegularProfissional(aplicacao, idMatricula.Value)}, GLOBAL_.TurmaService.GetIdsAlunosRegularProfissional(idTurma, aplicacao))

            'Faltas de Atividades Não Letivas
            If (atividades) Then
                Dim faltasSumarioAtividadeNL = FaltasSumariosNaoLetivas.GetFaltas(dataInicio, dataFim, idAlunos, idTurma, aplicacao, idTipoFalta)

                listFaltas.AddRange(faltasSumarioAtividadeNL)
            End If

            'Faltas de Apoios ao aluno
            If (apoios) Then
                Dim faltasSumarioApoios = FaltasSumariosApoios.GetFaltasRegular(anoLetivo, dataInicio, dataFim, idAlunos, idTipoFalta)

                listFaltas.AddRange(faltasSumarioApoios)
            End If

            'retirar faltas de alunos que não são alunos do professor logado
            If listFaltas.Any() AndAlso apenasAlunosProf Then
                Dim faltAlunosProf As List(Of DTOAlunosDaDisciplinaDoProfessor) = GalmelioApp.AlunosService.GetAlunosTurmaProfessor(aplicacao, idTurma, idProf, False)
                Dim alunosProfSet = New HashSet(Of Integer)(faltAlunosProf.Select(Function(x) x.FK_Aluno).Distinct())
                listFaltas.RemoveAll(Function(x) Not alunosProfSet.Contains(x.FK_Aluno))
            End If

            Return listFaltas
        End Function

        Public Shared Function GetFaltasTurmaJustificar(isAdmin As Boolean, idProf As Integer, anoLetivo As Integer, inicioPeriodoAtivo As Date, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, aulas As Boolean, atividades As Boolean, apoios As Boolean, ip As String) As ValidationResult(Of List(Of AppServices.Models.AlunoFaltas))
            Return GetFaltasTurmaJustificar(isAdmin, idProf, anoLetivo, inicioPeriodoAtivo, idTurma, aplicacao, dataInicio, dataFim, aulas, atividades, apoios, Nothing, ip)
        End Function

        ''' <summary>
        ''' Only administrators or the turma's class director get past the gate; anyone else gets an
        ''' invalid result with an empty list.
        ''' </summary>
        Public Shared Function GetFaltasTurmaJustificar(isAdmin As Boolean, idProf As Integer, anoLetivo As Integer, inicioPeriodoAtivo As Date, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, aulas As Boolean, atividades As Boolean, apoios As Boolean, idMatricula As Integer?, ip As String) As ValidationResult(Of List(Of AppServices.Models.AlunoFaltas))
            Dim faltasModels = New List(Of AppServices.Models.AlunoFaltas)

            'Actualmente a funcionalidade está disponível somente para administradores e para quem pertence à correcta Direcção de Turma
            Dim turmaService = New EnsinoBasico.TurmaServiceNovoLayout()
            Dim isUserDT As Boolean = turmaService.VerificaDirectorTumaDaTurma(idTurma, idProf)
            Dim userTemPermissoes = If(isAdmin, True, isUserDT)
            If (Not userTemPermissoes) Then
                Dim msg = "O utilizador não tem permissões para aceder a esta funcionalidade."
                Return ValidationResult(Of List(Of AppServices.Models.AlunoFaltas)).NotValidResult(msg, faltasModels)
            End If
            Dim configs = GalmelioApp.GalmelioAppHelper.GetConfigsRegular(1)
            Dim Config_DTPodeJustificarFaltasTodosPeriodos = configs.DTPodeJustificarFaltasTodosPeriodos

            ' Applies whenever the user is class director, even if also admin, unless the config
            ' allows all periods; a start date before the active period is moved forward to the
            ' period's first day, so earlier records are never fetched.
            If (isUserDT AndAlso Not Config_DTPodeJustificarFaltasTodosPeriodos) Then
                If (dataInicio.Date < inicioPeriodoAtivo.Date) Then dataInicio = inicioPeriodoAtivo
            End If


            ' Past the gate the user is admin or director, so the last argument is always False
            ' here and no teacher filter is applied.
            Dim faltas = GetFaltasTurma(anoLetivo, idTurma, aplicacao, dataInicio, dataFim, aulas, atividades, apoios, Nothing, idMatricula, ip, idProf, Not isUserDT AndAlso Not isAdmin)
            For Each f In faltas
                ' Records that cannot be justified are dropped before any model is built.
                If Not FaltasHelper.IsFaltaJustificavel(f) Then Continue For
                Dim fModel = Models.AlunoFaltas.FromDTOAlunoFaltas(f, False, "", "")
                SetPermissoesEdicao(fModel, userTemPermissoes, isAdmin, isUserDT, Config_DTPodeJustificarFaltasTodosPeriodos, inicioPeriodoAtivo)
                ' Only models disabled as a whole are dropped; models with just some entries
                ' disabled are still returned.
                If Not fModel.IsEnabled Then Continue For
                faltasModels.Add(fModel)
            Next

            Return ValidationResult(Of List(Of AppServices.Models.AlunoFaltas)).ValidResult(faltasModels)
        End Function

        ''' <summary>
        ''' Unlike GetFaltasTurmaJustificar there is no permission gate and no date clamp: every
        ''' fetched record is returned, with permissions expressed only through disabled flags, and
        ''' the teacher filter applies when the user is neither director nor admin.
        ''' </summary>
        Public Shared Function GetFaltasTurmaEdicao(isAdmin As Boolean, idProf As Integer, anoLetivo As Integer, inicioPeriodoAtivo As Date, idTurma As Integer, aplicacao As AppItem, dataInicio As Date, dataFim As Date, tiposFaltaObrigatorios As List(Of Integer), aulas As Boolean, atividades As Boolean, apoios As Boolean, ip As String) As ValidationResult(Of List(Of AppServices.Models.AlunoFaltas))
            Dim faltasModels = New List(Of AppServices.Models.AlunoFaltas)

            Dim turmaService = New EnsinoBasico.TurmaServiceNovoLayout()
            Dim isUserDT As Boolean = turmaService.VerificaDirectorTumaDaTurma(idTurma, idProf)
            Dim faltas = GetFaltasTurma(anoLetivo, idTurma, aplicacao, dataInicio, dataFim, aulas, atividades, apoios, Nothing, ip, idProf, Not isUserDT AndAlso Not isAdmin)

            Dim configs = GalmelioApp.GalmelioAppHelper.GetConfigsRegular(1)
            Dim Config_DTPodeJustificarFaltasTodosPeriodos = configs.DTPodeJustificarFaltasTodosPeriodos
            Dim userTemPermissoes = If(isAdmin, True, isUserDT)
            For Each f In faltas
                Dim fModel = Models.AlunoFaltas.FromDTOAlunoFaltas(f, False, "", "")
                ' Runs before SetPermissoesEdicao, so the loops that disable entries also cover
                ' the added absence types.
                fModel.AddTiposFaltaQueNaoExistam(tiposFaltaObrigatorios)
                SetPermissoesEdicao(fModel, userTemPermissoes, isAdmin, isUserDT, Config_DTPodeJustificarFaltasTodosPeriodos, inicioPeriodoAtivo)

                faltasModels.Add(fModel)
            Next

            Return ValidationResult(Of List(Of AppServices.Models.AlunoFaltas)).ValidResult(faltasModels)
        End Function

        ''' <summary>
        ''' Rules apply in order: no permissions disables the whole model; for non-admins, a
        ''' director without the all-periods config loses records dated before the active period,
        ''' and an existing type 3 entry locks entries of types 1, 4 and 3; finally the presence
        ''' rules below run.
        ''' </summary>
        Friend Shared Sub SetPermissoesEdicao(ByRef falta As Models.AlunoFaltas,
                                             userTemPermissoes As Boolean,
                                             isAdmin As Boolean, isDT As Boolean, Config_DTPodeJustificarFaltasTodosPeriodos As Boolean, inicioPeriodActivo As Date)
            'Caso o utilizador não tenha permissões sobre a turma, aula, disciplina
            '-- as faltas ficam inactivas.
            If (Not userTemPermissoes) Then
                falta.Disable(MSG_SemPermissoes)
                Return
            End If

            ' Only stored entries (Id above 0) count for the type 3 check and the presence rule.
            Dim faltasJaGravadas = falta.Faltas.Where(Function(x) x.Id > 0).ToList

            If Not isAdmin Then
                If (isDT AndAlso Not Config_DTPodeJustificarFaltasTodosPeriodos) Then
                    If (falta.Data.Date < inicioPeriodActivo.Date) Then
                        falta.Disable(MSG_FaltaPeriodoPassado)
                        Return
                    End If
                End If
                Dim temFaltaDisciplinar = faltasJaGravadas.Any(Function(x) x.IdTipoFalta = 3)
                If (temFaltaDisciplinar) Then
                    For Each f In falta.Faltas
                        ' Entries of other types stay editable even when a type 3 entry exists.
                        If Not f.IdTipoFalta.IsIn(1, 4, 3) Then Continue For
                        f.IsEnabled = False
                        f.DisabledMessage = MSG_FaltaFD
                    Next
                End If
            End If

            If (falta.TipoAtividade = FaltaTipoAtividade.Atividade) Then 'Atividades não letivas permitem justificar apenas faltas gravadas.
                ' Find returns only the first type 6 entry, so only that one is disabled.
                Dim faltaPresenca = falta.Faltas.Find(Function(x) x.IdTipoFalta = 6) 'Presença
                If (faltaPresenca IsNot Nothing) Then
                    faltaPresenca.IsEnabled = False
                End If
            Else
                ' With no stored entries the counts are 0 and 0, so this is True and every entry
                ' is disabled; stored types {6, 6} also disable all, while {6, 2} leave them
                ' enabled.
                Dim allFaltasComoPresenca = Enumerable.Count(faltasJaGravadas, Function(x) x.IdTipoFalta = 6) = faltasJaGravadas.Count 'Presenças
                If (allFaltasComoPresenca) Then
                    falta.Faltas.ForEach(Sub(x) x.IsEnabled = False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Checks the data only: unlike SaveFaltasSumario, it makes no PodeGravarFaltas check and
        ''' assigns no modules before saving.
        ''' </summary>
        Public Shared Function SaveFaltasTurma(faltas As List(Of AppServices.Models.AlunoFaltas), user As String, ip As String) As ValidationResult
            Dim validation = ValidaDadosFaltas(faltas)
            If Not validation.IsValid Then Return validation

            Return SaveFaltasSemValidacoes(faltas, user, ip)
        End Function

        Public Shared Function GetFaltasDetalhesAlunoDisciplina(dados As Models.TotaisDeFaltas.DadosParaDetalhes) As List(Of Models.FaltaAlunoDetalhe)
            Dim servS = New EnsinoBasico.FaltasService
            Dim dadosTurmaService = New DadosExtraTurmaService
            ' The turma's extra summary configuration supplies the CalcularFaltasCEFPorCurso flag,
            ' which changes how the student's absences for the enrolment line are listed.
            Dim configTurmaSumario = dadosTurmaService.Get(Of InovarDal.DataStructRegular.ConfigTurmaSumario)(dados.IdTurma)
            Dim faltasDaDisciplina = servS.DaListaFaltasAluno(dados.IdLinhaMatricula, configTurmaSumario.CalcularFaltasCEFPorCurso)

            ' Each DTO is mapped one to one, so the result keeps the service's order and count.
            Return faltasDaDisciplina.Select(Function(f) Models.FaltaAlunoDetalhe.FromDTO(f)).ToList()
        End Function

    End Class

End Namespace
