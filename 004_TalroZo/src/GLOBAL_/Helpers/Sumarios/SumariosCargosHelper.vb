' Validates whether a teacher may write, and then save, a summary for a non-teaching activity. It
' returns a DTO that carries the summary together with its errors and permission flags. The
' instance is built once with the teacher, school year, period dates and deadline settings, and
' every check reads that shared context. ValidaEscritaDeSumario loads the existing summary for the
' slot, or prepares a new one, checks activity dates and the writing deadline, and loads enrolled
' students. ValidaGravacaoDeSumario first runs that same validation on the submitted summary, then
' adds content, absence, deadline and AGSE rule checks.
Imports System.Collections.Generic
Imports System.Linq
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports i9.CoreServices.Common.DTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.PresencasProfessor

Namespace GLOBAL_.Helpers.Sumarios

Public Class SumariosCargosHelper
    Implements ISumariosHelper

#Region "Propriedades"

    ''' <summary>
    ''' Deadline settings for non-teaching summaries, passed unchanged to
    ''' SumariosService.VerificaDataValidadeSumarioNaoLectivo in both validation methods.
    ''' </summary>
    Public Property NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer
    Public Property NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer

#Region "Contexto Sumário"

    Public Property AnoLectivo As Integer

    Public Property DataInicio_1P As Date

    Public Property DataFim_3P As Date

    ''' <summary>
    ''' Class-specific school-year window. It is used instead of the general window only when a
    ''' class is given and the summary comes from AppItem.Inovar.
    ''' </summary>
    Public Property DataInicio_1PTurma As Date
    Public Property DataFim_3PTurma As Date

    ''' <summary>
    ''' When True, deadline limits are skipped. A new summary is still checked against the
    ''' validation window, and an existing summary gets no date check at all.
    ''' </summary>
    Public Property IgnorarRestricoesEscritaSumario As Boolean

#End Region

#Region "Contexto Aula"

    Public Property FK_Professor As Integer

#End Region

#End Region

#Region "Construtor"

    ''' <summary>
    ''' The class window falls back to the general 1P start and 3P end when its dates are not
    ''' supplied, so the class properties always hold a usable date.
    ''' </summary>
    Public Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, DataInicio_1PTurma As Date?, DataFim_3PTurma As Date?, IgnorarRestricoesEscritaSumario As Boolean, NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer, NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer)
        Me.FK_Professor = FK_Professor
        Me.AnoLectivo = AnoLectivo
        Me.DataInicio_1P = DataInicio1P
        Me.DataFim_3P = DataFim3P
        Me.DataInicio_1PTurma = If(DataInicio_1PTurma.HasValue, DataInicio_1PTurma.Value, DataInicio_1P)
        Me.DataFim_3PTurma = If(DataFim_3PTurma.HasValue, DataFim_3PTurma.Value, DataFim_3P)

        Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario

        Me.NumeroMaximoDiasParaFazerSumarioNaoLetivo = NumeroMaximoDiasParaFazerSumarioNaoLetivo
        Me.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = NumeroMaximoMinutosParaFazerSumarioNaoLetivo
    End Sub

#End Region

#Region "Métodos"

#Region "Validação"

    ''' <summary>
    ''' Unpacks a timetable entry and delegates to the full overload, so both entry points share one
    ''' set of rules.
    ''' </summary>
    Public Function ValidaEscritaDeSumario(horario As DTOHorarioDocenteConjunto) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario

        Return Me.ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.FK_Professor, horario.FK_ActividadeNaoLectiva, horario.FK_ProfessorActividadeNaoLectiva, horario.FK_Turma, horario.ActividadeAberta, horario.AplicacaoOrigem)

    End Function

    ''' <summary>
    ''' Returns early with only errors when the input is unusable. Otherwise it returns the stored
    ''' summary for the slot, or a new one filled from the arguments. Error flags are recorded
    ''' through GuardaValidacaoSumario.
    ''' </summary>
    Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_Professor As Integer, FK_ActividadeNaoLectiva As Integer, FK_ProfessorActividadeNaoLectiva As Integer, FK_Turma As Integer, ActividadeAberta As Boolean, AplicacaoOrigem As AppItem) As DTOSumariosComValidacao
        Dim sR As New SumariosService()

        Dim resultado As DTOSumariosComValidacao
        Dim errosGerais As New List(Of String)

        ' Fails when the day is the default Date or either time is blank. The AddTime calls below
        ' need both times.
        If Not (Dia <> Nothing AndAlso Not String.IsNullOrWhiteSpace(HoraInicio)) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then errosGerais.Add("Data inválida")

        If FK_Professor = 0 OrElse FK_ActividadeNaoLectiva = 0 Then errosGerais.Add("Não é possível determinar o sumário para os dados indicados")

        If errosGerais.Any() Then
            resultado = New DTOSumariosComValidacao
            resultado.GuardaValidacaoSumario(False, False, False, False, errosGerais)
            Return resultado
        End If

        Dim DataInicioValidacao As Date
        Dim DataTermoValidacao As Date

        Dim DataHoraInicio As Date = Dia.Date.AddTime(HoraInicio)
        Dim DataHoraTermo As Date = Dia.Date.AddTime(HoraTermo)

        Dim limiteOnline As Boolean = False
        Dim limiteOnlineMaisUmaDia As Boolean = False

        ' Looks up an existing summary for this teacher, activity, class, day and start time.
        ' PK_Sumario = 0 afterwards means none exists, and a new one is being created.
        resultado = New DTOSumariosComValidacao(sR.Get_SumarioCargo(FK_Professor, FK_ActividadeNaoLectiva, FK_Turma, Dia, HoraInicio, FK_ProfessorActividadeNaoLectiva))
        resultado.AtividadeAberta = ActividadeAberta

        ' Chooses the date window for the deadline check. For example, FK_Turma = 5 from Inovar
        ' uses the class window, while FK_Turma = 5 from any other application uses the general
        ' 1P–3P window.
        If FK_Turma = 0 OrElse AplicacaoOrigem <> AppItem.Inovar Then
            DataInicioValidacao = Me.DataInicio_1P
            DataTermoValidacao = Me.DataFim_3P
        Else
            DataInicioValidacao = Me._DataInicio_1PTurma
            DataTermoValidacao = Me._DataFim_3PTurma
        End If

        ' A new summary is seeded from the arguments so the caller receives a complete DTO.
        ' DataGravacao is stamped with the current time.
        If resultado.PK_Sumario = 0 Then
            resultado.FK_ActividadeNaoLectiva = FK_ActividadeNaoLectiva
            resultado.FK_Professor = FK_Professor
            resultado.FK_Turma = FK_Turma
            resultado.DataSumario = Dia
            resultado.HoraInicio = HoraInicio
            resultado.HoraTermo = HoraTermo
            resultado.DataGravacao = Now
            resultado.Aplicacao = AplicacaoOrigem
            resultado.FK_ProfessorActividadeNaoLectiva = FK_ProfessorActividadeNaoLectiva

            Dim svcProfessor As ProfessorService = New ProfessorService()

            Dim ativNaoLetivaDentroData = svcProfessor.VerificaAtividadeNaoLetivaDentroData(DataHoraInicio, FK_Professor, Me.AnoLectivo, FK_ActividadeNaoLectiva, FK_ProfessorActividadeNaoLectiva)
            ' Outside the activity's own start and end dates, validation stops at once. This skips
            ' the deadline and student loading.
            If Not ativNaoLetivaDentroData Then
                resultado.GuardaValidacaoSumario(False, False, False, False, New String() {"A data selecionada não se enquadra nas datas de início e termo da atividade não letiva em causa."})
                Return resultado
            End If
            If Me.IgnorarRestricoesEscritaSumario Then
                ' Only the interval message is collected here. A blank message means the date
                ' passed, and it is dropped further down.
                errosGerais.Add(Utils.ValidaDataSumarioNoIntervalo(Dia, DataInicioValidacao, DataTermoValidacao).Message)
            Else
                Dim validacaoHoraFimSumarioNaLimite As ValidationResult = SumariosService.VerificaDataValidadeSumarioNaoLectivo(DataHoraInicio, DataInicioValidacao, DataTermoValidacao, False, Me.NumeroMaximoDiasParaFazerSumarioNaoLetivo, Me.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, Me.AnoLectivo)
                If Not validacaoHoraFimSumarioNaLimite.IsValid Then
                    ' When the normal deadline has passed, a granted extension for this slot is
                    ' looked up. An extension whose Item1 is still in the future suppresses the
                    ' deadline error.
                    Dim novoLimite = New TalroZo.EnsinoBasico.NovosLimitesParaSumarioService().GetNovoLimite(FK_Turma, 0, 0, DataHoraInicio, DataHoraTermo, FK_Professor, 0, ModalidadeDeEnsino.Regular)

                    If novoLimite IsNot Nothing AndAlso novoLimite.Item1 > Now Then
                        limiteOnline = True
                        limiteOnlineMaisUmaDia = novoLimite.Item2
                    Else
                        errosGerais.Add(validacaoHoraFimSumarioNaLimite.Message)
                    End If
                End If
            End If

            ' Enrolled students come from the class when one is set, otherwise from the teacher's
            ' activity assignment for the school year.
            If FK_Turma <> 0 Then
                resultado.AlunosInscritos = New ProfessorService().GetAlunosInscritosNaAtividadeDeTurma(FK_Turma, AplicacaoOrigem, Dia)
            Else
                resultado.AlunosInscritos = New ProfessorService().GetAlunosInscritosNaAtividade(FK_ProfessorActividadeNaoLectiva, FK_ActividadeNaoLectiva, FK_Professor, Me.AnoLectivo)
            End If

            ' Passing checks contribute empty messages. Removing them ensures only real failures
            ' block the summary.
            errosGerais.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))
            If errosGerais.Any() Then
                resultado.GuardaValidacaoSumario(False, False, False, False, errosGerais)
                Return resultado
            End If
        ElseIf Not Me.IgnorarRestricoesEscritaSumario Then
            ' Existing summaries are checked against the deadline with the existing-summary flag
            ' set to True. Unlike new summaries, no extension is looked up.
            errosGerais.Add(SumariosService.VerificaDataValidadeSumarioNaoLectivo(DataHoraInicio, DataInicioValidacao, DataTermoValidacao, True, Me.NumeroMaximoDiasParaFazerSumarioNaoLetivo, Me.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, Me.AnoLectivo).Message)
            errosGerais.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))

            If errosGerais.Any() Then
                ' For an existing summary the first flag is True, unlike every other failure path
                ' in this method.
                resultado.GuardaValidacaoSumario(True, False, False, False, errosGerais)
                Return resultado
            End If
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Validates a submitted summary for saving. Failures are accumulated in a message-to-flag
    ''' dictionary rather than returned at the first one.
    ''' </summary>
    Public Function ValidaGravacaoDeSumario(sumario As DTOSumariosComValidacao) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaGravacaoDeSumario
        Dim sProfessor = New ProfessorService()
        Dim sPresencas = New PresencaService()

        Dim validacoes = New Dictionary(Of String, Boolean)()

        ' Missing identifiers, date or times make further checks meaningless, so the submitted DTO
        ' itself is returned with a single error.
        If sumario.FK_Professor = 0 OrElse sumario.FK_ActividadeNaoLectiva = 0 OrElse sumario.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(sumario.HoraInicio) OrElse String.IsNullOrWhiteSpace(sumario.HoraTermo) Then
            sumario.GuardaValidacaoSumario(False, False, False, False, New String() {"Falta preencher informações do sumário!"})

            Return sumario
        End If

        ' Revalidates the slot from scratch. The description and student list typed by the user
        ' are then copied onto the result, replacing the values loaded during validation.
        Dim ResultadoDaCriacao As DTOSumariosComValidacao = Me.ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Professor, sumario.FK_ActividadeNaoLectiva, sumario.FK_ProfessorActividadeNaoLectiva, sumario.FK_Turma, sumario.AtividadeAberta, sumario.Aplicacao)
        ResultadoDaCriacao.DescricaoSumario = sumario.DescricaoSumario
        ResultadoDaCriacao.AlunosInscritos = sumario.AlunosInscritos

        If Not IsNothing(ResultadoDaCriacao) AndAlso ResultadoDaCriacao.TemErros Then
            Return ResultadoDaCriacao
        End If

        ' The same window selection as in ValidaEscritaDeSumario, so both methods judge the
        ' deadline against identical dates.
        Dim DataHoraInicio As Date = ResultadoDaCriacao.DataSumario.Date.AddTime(ResultadoDaCriacao.HoraInicio)

        Dim DataInicioValidacao As Date
        Dim DataTermoValidacao As Date

        If ResultadoDaCriacao.FK_Turma = 0 OrElse ResultadoDaCriacao.Aplicacao <> AppItem.Inovar Then
            DataInicioValidacao = Me.DataInicio_1P
            DataTermoValidacao = Me.DataFim_3P
        Else
            DataInicioValidacao = Me._DataInicio_1PTurma
            DataTermoValidacao = Me._DataFim_3PTurma
        End If

        'Verifica ativ.
        Dim ativNaoLetivaDentroData = sProfessor.VerificaAtividadeNaoLetivaDentroData(ResultadoDaCriacao.DataSumario, ResultadoDaCriacao.FK_Professor, Me.AnoLectivo, ResultadoDaCriacao.FK_ActividadeNaoLectiva, ResultadoDaCriacao.FK_ProfessorActividadeNaoLectiva)
        If Not ativNaoLetivaDentroData Then
            ' When the activity dates fail, the remaining content checks are skipped. The AGSE
            ' rules below still run.
            validacoes("A data selecionada não se enquadra nas datas de início e termo da atividade não letiva em causa.") = True
        Else
            ' A description that is empty or only spaces counts as not written.
            validacoes("Não escreveu o sumário.") = Trim(ResultadoDaCriacao.DescricaoSumario) = ""

            If ResultadoDaCriacao.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(ResultadoDaCriacao.HoraInicio) OrElse String.IsNullOrWhiteSpace(ResultadoDaCriacao.HoraTermo) Then
                validacoes("Não selecionou o tempo.") = True
            Else
                ' The presence service decides whether the teacher may write for this slot. A
                ' False answer records the absence message.
                validacoes("Não é possível redigir o sumário na data e hora selecionados porque está marcado como falta.") = Not sPresencas.GetIfTeacherCanDoSummary(ResultadoDaCriacao.DataSumario.Date, ResultadoDaCriacao.HoraInicio, ResultadoDaCriacao.HoraTermo, 0, 0, ResultadoDaCriacao.FK_Turma, 0, 0, ResultadoDaCriacao.FK_Professor, "", ResultadoDaCriacao.FK_ActividadeNaoLectiva, ResultadoDaCriacao.Aplicacao)

                ' New summaries already had the deadline checked, with extensions, in
                ' ValidaEscritaDeSumario.
                If Not Me.IgnorarRestricoesEscritaSumario AndAlso ResultadoDaCriacao.PK_Sumario > 0 Then
                    ' Inside this branch PK_Sumario > 0 always holds, so the existing-summary
                    ' variant of the deadline rule is applied.
                    Dim erroLimiteHoras = SumariosService.VerificaDataValidadeSumarioNaoLectivo(DataHoraInicio, DataInicioValidacao, DataTermoValidacao, ResultadoDaCriacao.PK_Sumario > 0, Me.NumeroMaximoDiasParaFazerSumarioNaoLetivo, Me.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, Me.AnoLectivo).Message
                    ' The message itself is the key. An empty message means the deadline was met
                    ' and is stored with False.
                    validacoes(erroLimiteHoras) = Not String.IsNullOrEmpty(erroLimiteHoras)
                End If
            End If
        End If

        'Valida regras AGSE
        For Each err As String In Utils.ValidaRegrasAGSE(ResultadoDaCriacao)
            ' Every message returned by the AGSE rules is treated as a failure.
            validacoes(err) = True
        Next

        ' Builds the error list from the dictionary entries flagged as failures.
        Dim erros = Utils.BadDataResult(validacoes)

        ' Any error blocks editing. An existing summary can still be opened, but a new one cannot.
        If erros.Any() Then
            ResultadoDaCriacao.Erros.AddRange(erros)
            ResultadoDaCriacao.PodeEditar = False
            ResultadoDaCriacao.PodeAbrir = ResultadoDaCriacao.PK_Sumario > 0
        End If

        Return ResultadoDaCriacao
    End Function

#End Region

#End Region

End Class

End Namespace
