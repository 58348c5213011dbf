' Checks whether a lesson summary can be written or saved for an artistic-education student group.
' The constructor stores the teacher, the year, the period dates and the group id.
' ValidaEscritaDeSumario loads the stored summary for the group and time slot. If none is stored,
' it fills a new one from the slot and the shift's starting summary number.
' ValidaGravacaoDeSumario repeats that lookup with the submitted values and copies the user's
' text, module and planning choices onto the result. It then adds errors from the content,
' planning, teacher-absence and rule checks. When any error is found, the summary can no longer be
' edited.
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoArtistico
Imports MilaLia.Core.Extensions.Collections
Namespace GLOBAL_.Helpers.Sumarios
Public Class SumariosAulasArtisticoHelper
    Implements ISumariosHelper

    Public Property PontualidadeSumarioPermitida As Boolean
    Public Property VeSeAlunoJaTemSumario As Boolean
    Public Property AnoLectivo As Integer

    Public Property DataInicio_1P As Date
    Public Property DataFim_3P As Date
    Public Property DataInicio_1PTurma As Date
    Public Property DataFim_3PTurma As Date
    Public Property IgnorarRestricoesEscritaSumario As Boolean
    Public Property FK_Professor As Integer
    Public Property IdAlunosDisciplinaProfessor As Integer

    ''' <summary>
    ''' When the class-level period dates are null, they fall back to the school-wide period dates,
    ''' so DataInicio_1PTurma and DataFim_3PTurma always hold a value.
    ''' </summary>
    Public Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, DataInicio_1PTurma As Date?, DataFim_3PTurma As Date?, PontualidadeSumarioPermitida As Boolean, VeSeAlunoJaTemSumario As Boolean, IgnorarRestricoesEscritaSumario As Boolean, idAlunosDisciplinaProfessor As Integer)
        Me.FK_Professor = FK_Professor
        Me.AnoLectivo = AnoLectivo
        Me.DataInicio_1P = DataInicio1P
        Me.DataFim_3P = DataFim3P
        Me.DataInicio_1PTurma = If(DataInicio_1PTurma.HasValue, DataInicio_1PTurma.Value, DataInicio_1P)
        Me.DataFim_3PTurma = If(DataFim_3PTurma.HasValue, DataFim_3PTurma.Value, DataFim_3P)
        Me.PontualidadeSumarioPermitida = PontualidadeSumarioPermitida
        Me.VeSeAlunoJaTemSumario = VeSeAlunoJaTemSumario
        Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario
        Me.IdAlunosDisciplinaProfessor = idAlunosDisciplinaProfessor
    End Sub

    ''' <summary>
    ''' Unpacks a timetable entry into the detailed overload.
    ''' </summary>
    Public Function ValidaEscritaDeSumario(horario As DTOHorarioDocenteConjunto) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario
        Return ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.FK_Professor, horario.FK_Turma, horario.FK_Disciplina, horario.FK_GrupoOpcaoDisciplinar, horario.FK_TipoDisciplina, horario.FK_OfertaTurno, horario.NumeroTurno, horario.ModalidadeDeEnsino, horario.AplicacaoOrigem)
    End Function

    Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_Professor As Integer, FK_Turma As Integer, FK_Disciplina As Integer, FK_GrupoOpcaoDisciplinar As Integer, FK_TipoDisciplina As Integer, Fk_OfertaTurno As Integer, NumeroTurno As Integer, ModalidadeDeEnsino As ModalidadeDeEnsino, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As DTOSumariosComValidacao
        ' A group id of 0 leaves nothing to look up, so the method returns an invalid summary
        ' before calling any service.
        If IdAlunosDisciplinaProfessor = 0 Then
            Return DTOSumariosComValidacao.NovoSumarioInvalido("Não é possível determinar o sumário para os dados indicados")
        End If

        ' Dia = Nothing compares against the default Date value, so an unset date is rejected
        ' along with blank start or end times.
        If Dia = Nothing OrElse String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then
            Return DTOSumariosComValidacao.NovoSumarioInvalido("Data inválida")
        End If

        Dim serService As New ArtisticoService
        ' The looked-up summary is wrapped with validation state; a PK_Sumario of 0 is treated
        ' below as a summary not yet stored.
        Dim sumarioRetorno As New DTOSumariosComValidacao(serService.Get_SumarioAlunosGrupo(FK_Professor, FK_Disciplina, IdAlunosDisciplinaProfessor, Dia, HoraInicio, HoraTermo))

        ' Builds the group id, a '#' and a new GUID, for example "42#" followed by the GUID, so
        ' each call yields a different value. ValidaGravacaoDeSumario replaces it with the value
        ' submitted.
        sumarioRetorno.SumarioAulasConjuntas = IdAlunosDisciplinaProfessor & "#" & Guid.NewGuid.ToString

        sumarioRetorno.IdAlunosDisciplinaProfessor = IdAlunosDisciplinaProfessor

        ' Fetches the starting summary numbers for just this one shift, keyed by shift id.
        Dim dicNumerosIniciaisSumarios = New EnsinoBasico.ProfessorServiceNovoLayout().DaNumeroInicialSumarios(New Integer() {Fk_OfertaTurno})

        If sumarioRetorno.PK_Sumario = 0 Then
            ' New summaries take the teacher stored by the constructor, while the lookup above
            ' used the FK_Professor argument.
            sumarioRetorno.FK_Professor = Me.FK_Professor
            sumarioRetorno.DataSumario = Dia
            sumarioRetorno.FK_Turma = FK_Turma
            sumarioRetorno.FK_Disciplina = FK_Disciplina
            sumarioRetorno.DataGravacao = Now
            sumarioRetorno.FK_OfertaTurno = Fk_OfertaTurno
            sumarioRetorno.HoraInicio = HoraInicio
            sumarioRetorno.HoraTermo = HoraTermo
            sumarioRetorno.NumeroTurno = NumeroTurno
            sumarioRetorno.NumeroSumario = 0
            sumarioRetorno.FK_GrupoOpcaoDisciplinar = FK_GrupoOpcaoDisciplinar
            sumarioRetorno.FK_TipoDisciplina = FK_TipoDisciplina

            ' The property is passed ByRef, so it receives the number found. If the shift has no
            ' entry, TryGetValue writes the default 0.
            dicNumerosIniciaisSumarios.TryGetValue(Fk_OfertaTurno, sumarioRetorno.NumeroSumario)
        End If

        Return sumarioRetorno
    End Function

    Public Function ValidaGravacaoDeSumario(sumario As DTOSumariosComValidacao) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaGravacaoDeSumario
        Dim __erros As New Dictionary(Of String, Boolean)

        ' Required fields are checked before any lookup; a missing one returns the submitted
        ' summary with all four validation flags false.
        If sumario.FK_Professor = 0 OrElse sumario.FK_Disciplina = 0 OrElse sumario.DataSumario = Nothing OrElse
            String.IsNullOrWhiteSpace(sumario.HoraInicio) OrElse String.IsNullOrWhiteSpace(sumario.HoraTermo) Then
            sumario.GuardaValidacaoSumario(False, False, False, False, {"Falta preencher informações do sumário!"})
            Return sumario
        End If

        'Dados Gerais
        Dim sumarioRetorno = ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Professor, sumario.FK_Turma, sumario.FK_Disciplina, sumario.FK_GrupoOpcaoDisciplinar, sumario.FK_TipoDisciplina, sumario.FK_OfertaTurno, sumario.NumeroTurno, sumario.TipoDeEnsino, sumario.Aplicacao)

        ' The user-entered fields are copied after the lookup, so they replace the stored values,
        ' including the generated SumarioAulasConjuntas key.
        sumarioRetorno.SumarioAulasConjuntas = sumario.SumarioAulasConjuntas
        sumarioRetorno.FK_Modulo = sumario.FK_Modulo
        sumarioRetorno.DescricaoSumario = sumario.DescricaoSumario
        sumarioRetorno.Fks_PlanificacaoConteudosEscolhidos = sumario.Fks_PlanificacaoConteudosEscolhidos

        ' Errors from the lookup itself, such as a missing group or date, are returned before any
        ' content check.
        If Not IsNothing(sumarioRetorno) AndAlso sumarioRetorno.TemErros() Then
            Return sumarioRetorno
        End If

        '-----------------------------------------
        'Validações de escrita de sumário
        '-----------------------------------------
        __erros(Constants.NAO_ESCREVEU_SUMARIO) = Trim(sumarioRetorno.DescricaoSumario) = ""
        ' A planning topic is required only for numbered summaries that use planning. Try falls
        ' back to False when the shift has no entry, which counts as no topic selected.
        __erros("Não selecionou pelo menos um tópico da planificação") = Not sumarioRetorno.SemNumeracao AndAlso sumarioRetorno.UsaPlanificacao AndAlso Not sumario.Planificacao.Try(sumario.FK_OfertaTurno, False)

        If sumarioRetorno.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(sumarioRetorno.HoraInicio) OrElse String.IsNullOrWhiteSpace(sumarioRetorno.HoraTermo) Then
            __erros("Não selecionou o tempo.") = True
        Else
            ' The absence check runs only when the date and both times are present; a false answer
            ' from the service marks the slot as blocked by an absence.
            __erros("Não é possível redigir o sumário na data e hora selecionados porque está marcado como falta.") = Not (New EnsinoBasico.PresencasProfessor.PresencaService).GetIfTeacherCanDoSummary(sumarioRetorno.DataSumario, sumarioRetorno.HoraInicio, sumarioRetorno.HoraTermo, sumarioRetorno.FK_Disciplina, sumarioRetorno.NumeroTurno, sumarioRetorno.FK_Turma, sumarioRetorno.FK_GrupoOpcaoDisciplinar, sumarioRetorno.FK_TipoDisciplina, sumarioRetorno.FK_Professor, sumarioRetorno.Grupo, sumarioRetorno.FK_ActividadeNaoLectiva, sumarioRetorno.Aplicacao)
        End If

        ' Each message returned by the rule check is flagged as an error.
        For Each erro In Utils.ValidaRegrasAGSE(sumarioRetorno)
            __erros(erro) = True
        Next

        ' __erros maps each message to whether it applies, and Utils.BadDataResult turns that map
        ' into the list of errors.
        Dim _erros = Utils.BadDataResult(__erros)

        If _erros.Any Then
            sumarioRetorno.Erros.AddRange(_erros)
            sumarioRetorno.PodeEditar = False
            ' Once an error is found, editing is blocked, and opening stays possible only for a
            ' summary that is already stored (PK_Sumario > 0).
            sumarioRetorno.PodeAbrir = sumarioRetorno.PK_Sumario > 0
        End If

        Return sumarioRetorno
    End Function

End Class
End Namespace
