Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace GLOBAL_.Helpers.Sumarios
    ''' <summary>
    ''' Decides whether a teacher may write and save a recurrent-education lesson summary, as the
    ''' other summary helpers do: the summary of the slot (the recurrent database's
    ''' P_ProfessorSumario), and for teachers the term dates, the days allowed after the lesson, the
    ''' timetable when summaries follow it and, when the school uses it, the address range.
    ''' </summary>
    Public Class SumariosAulasRecorrenteHelper
        Implements ISumariosHelper

        ''' <summary>
        ''' The constructor fills these properties, and both validations read them. A zero
        ''' FK_Professor makes every write check fail.
        ''' </summary>
        Public Property FK_Professor As Integer
        Public Property AnoLectivo As Integer
        Public Property DataInicio_1P As Date
        Public Property DataFim_3P As Date
        Public Property IgnorarRestricoesEscritaSumario As Boolean
        ''' <summary>
        ''' A value of 0 or less turns the creation deadline off.
        ''' </summary>
        Public Property RecorrenteNumeroMaximoDiasParaFazerSumario As Integer
        Public Property RecorrenteUsarGamaIPs As Boolean
        Public Property RecorrenteSumariosPeloHorario As Boolean
        Public Property RecorrenteSumariosPorHoraInicioFim As Boolean
        Public Property FK_Escola As Integer
        Public Property IP As String
        Public Property IsProfessor As Boolean

        Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, IgnorarRestricoesEscritaSumario As Boolean, RecorrenteNumeroMaximoDiasParaFazerSumario As Integer,
                RecorrenteUsarGamaIPs As Boolean, RecorrenteSumariosPeloHorario As Boolean, RecorrenteSumariosPorHoraInicioFim As Boolean, FK_Escola As Integer, IP As String, IsProfessor As Boolean)
            Me.FK_Professor = FK_Professor
            Me.AnoLectivo = AnoLectivo
            Me.DataInicio_1P = DataInicio1P
            Me.DataFim_3P = DataFim3P
            Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario
            Me.RecorrenteNumeroMaximoDiasParaFazerSumario = RecorrenteNumeroMaximoDiasParaFazerSumario
            Me.RecorrenteUsarGamaIPs = RecorrenteUsarGamaIPs
            Me.RecorrenteSumariosPeloHorario = RecorrenteSumariosPeloHorario
            Me.RecorrenteSumariosPorHoraInicioFim = RecorrenteSumariosPorHoraInicioFim
            Me.FK_Escola = FK_Escola
            Me.IP = IP
            Me.IsProfessor = IsProfessor
        End Sub

        ''' <summary>
        ''' Unlike EFA, the shift offer is passed on so the stored summary can be narrowed to it.
        ''' </summary>
        Public Function ValidaEscritaDeSumario(horario As DTOHorarioDocenteConjunto) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario
            Return ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.FK_Turma, horario.FK_Disciplina, horario.FK_OfertaTurno)
        End Function

        Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_Turma As Integer, FK_Disciplina As Integer, FK_OfertaTurno As Integer) As DTOSumariosComValidacao
            Dim erros As New List(Of String)
            ' Both input checks run before returning, so their messages can appear together.
            If Dia = Nothing OrElse String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then erros.Add("Data inválida")
            If FK_Professor = 0 OrElse FK_Disciplina = 0 OrElse FK_Turma = 0 Then erros.Add("Não é possível determinar o sumário para os dados indicados")
            If erros.Any() Then Return DTOSumariosComValidacao.NovoSumarioInvalido(erros)

            ' DaSumario already sets the current teacher on an empty result. This helper has no
            ' closed-class check.
            Dim sumario As New DTOSumariosComValidacao(DaSumario(FK_Turma, FK_Disciplina, FK_OfertaTurno, Dia, HoraInicio, HoraTermo))
            sumario.Aplicacao = AppItem.Recorrente
            sumario.TipoDeEnsino = ModalidadeDeEnsino.Recorrente

            ' The checks below apply only to teachers without the override.
            If IsProfessor AndAlso Not IgnorarRestricoesEscritaSumario Then
                erros.Add(Utils.ValidaDataSumarioNoIntervalo(Dia, DataInicio_1P, DataFim_3P).Message)
                If RecorrenteUsarGamaIPs Then erros.Add(SumariosService.VerificaSeIPValido(FK_Turma, AppItem.Recorrente, IP, FK_Escola).Message)
                ' The deadline applies only to new summaries. For example, Dia 10 March with a
                ' maximum of 2 gives a limit of 13 March 00:00. Creating is then allowed through
                ' the end of 12 March, and the message shows 12 March. Dia.Date drops the lesson's
                ' time, while Now keeps the current time.
                If sumario.PK_Sumario = 0 AndAlso RecorrenteNumeroMaximoDiasParaFazerSumario > 0 Then
                    Dim limite As Date = Dia.Date.AddDays(RecorrenteNumeroMaximoDiasParaFazerSumario + 1)
                    If Now >= limite Then erros.Add(String.Format("Este sumário podia ser criado até {0}.", limite.AddDays(-1).To_ddmmyyyy_ZeroPadded()))
                End If
                ' The timetable is checked only for new summaries and only when summaries follow
                ' the timetable. Existing summaries stay editable even if their slot has left the
                ' timetable.
                If sumario.PK_Sumario = 0 AndAlso RecorrenteSumariosPeloHorario AndAlso Not TemAulaNoHorario(FK_Turma, FK_Disciplina, Dia, HoraInicio) Then
                    erros.Add("Não existe registo no horário para este sumário.")
                End If
                ' Blank messages come from checks that passed and are dropped here.
                erros.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))
            End If
            ' With errors, the first flag follows PK_Sumario > 0 and the rest are False. Without
            ' errors, the first two flags are True.
            If erros.Any() Then
                sumario.GuardaValidacaoSumario(sumario.PK_Sumario > 0, False, False, False, erros)
            Else
                sumario.GuardaValidacaoSumario(True, True, False, False, Nothing)
            End If
            Return sumario
        End Function

        ''' <summary>
        ''' Rechecks the slot, then the caller's text and hours and the certification rules.
        ''' </summary>
        Public Function ValidaGravacaoDeSumario(sumario As DTOSumariosComValidacao) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaGravacaoDeSumario
            ' The required fields are checked before any lookup. A missing field returns the
            ' caller's object with all flags False.
            If sumario.FK_Disciplina = 0 OrElse sumario.FK_Turma = 0 OrElse sumario.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(sumario.HoraInicio) OrElse String.IsNullOrWhiteSpace(sumario.HoraTermo) Then
                sumario.GuardaValidacaoSumario(False, False, False, False, {"Falta preencher informações do sumário!"})
                Return sumario
            End If
            ' The slot is revalidated from storage using the caller's shift offer. Only the text
            ' and module are copied from the caller.
            Dim validado = ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Turma, sumario.FK_Disciplina, sumario.FK_OfertaTurno)
            validado.DescricaoSumario = sumario.DescricaoSumario
            validado.FK_Modulo = sumario.FK_Modulo
            If validado.TemErros Then Return validado

            Dim validacoes As New Dictionary(Of String, Boolean)
            Dim texto = Utils.ValidaTextoSumarioVazioOuTemEnters(validado.DescricaoSumario)
            If Not texto.IsValid Then validacoes(texto.Message) = True
            ' This reuses the EFA helper's check, so the end hour must be strictly later than the
            ' start.
            validacoes("A hora de termo tem de ser posterior à hora de início.") = Not SumariosAulasEFAHelper.SumarioTemHorasValidas(validado.HoraInicio, validado.HoraTermo)
            For Each erro As String In Utils.ValidaRegrasAGSE(validado)
                validacoes(erro) = True
            Next
            Dim erros = Utils.BadDataResult(validacoes)
            ' Failed rules block editing, while an existing summary can still be opened.
            If erros.Any() Then
                validado.Erros.AddRange(erros)
                validado.PodeEditar = False
                validado.PodeAbrir = validado.PK_Sumario > 0
            End If
            Return validado
        End Function

        ''' <summary>
        ''' The recurrent summary of the class and subject (and shift offer, when given) on the day at
        ''' that start hour; key 0 with the slot's data when there is none.
        ''' </summary>
        Private Function DaSumario(idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer, dia As Date, horaInicio As String, horaTermo As String) As DTOSumarios
            ' The DTO is filled from the slot first, so an empty result still carries the class,
            ' subject, date, hours, shift offer and current teacher.
            Dim dto As New DTOSumarios With {.FK_Turma = idTurma, .FK_Disciplina = idDisciplina, .DataSumario = dia.Date, .HoraInicio = horaInicio, .HoraTermo = horaTermo, .FK_Professor = FK_Professor, .FK_OfertaTurno = idOfertaTurno}
            ' CONVERT(date) ignores the stored time of day. HoraInicio must match the text
            ' exactly, so "8:30" does not find "08:30". The shift-offer filter is added only when
            ' the id is above 0, but the parameter is always passed. When several rows match,
            ' ordering by DataGravacao DESC picks the most recently saved one.
            Dim dt As DataTable = SQL.Q(BdItem.Recorrente,
                "SELECT TOP 1 * FROM P_ProfessorSumario WHERE FK_Turma = @turma AND FK_Disciplina = @disciplina AND CONVERT(date, DataSumario) = @dia AND HoraInicio = @hora" &
                If(idOfertaTurno > 0, " AND FK_OfertaTurno = @oferta", "") & " ORDER BY DataGravacao DESC",
                SQL.Parameter("turma", idTurma), SQL.Parameter("disciplina", idDisciplina), SQL.Parameter("dia", dia.Date), SQL.Parameter("hora", horaInicio), SQL.Parameter("oferta", idOfertaTurno))
            If dt.Rows.Count = 0 Then Return dto
            Dim r As DataRow = dt.Rows(0)
            ' Each read has a fallback. The teacher, shift offer and end hour fall back to the
            ' slot's own values, and the end hour comes from the HoraFim column.
            dto.PK_ProfessorSumario = r.Try("PK_ProfessorSumario", 0)
            dto.FK_Professor = r.Try("FK_Professor", FK_Professor)
            dto.FK_OfertaTurno = r.Try("FK_OfertaTurno", idOfertaTurno)
            dto.DescricaoSumario = r.Try("DescricaoSumario", "")
            dto.NumeroSumario = r.Try("NumeroSumario", 0)
            ' A missing save date is left at the default Date.
            dto.DataGravacao = r.Try(Of Date)("DataGravacao", Nothing)
            dto.HoraTermo = r.Try("HoraFim", horaTermo)
            dto.SumarioAulasConjuntas = r.Try("SumarioAulasConjuntas", "")
            Return dto
        End Function

        ''' <summary>Whether the timetable has the class's lesson of the subject that day at that start.</summary>
        Private Shared Function TemAulaNoHorario(idTurma As Integer, idDisciplina As Integer, dia As Date, horaInicio As String) As Boolean
            ' Colons are stripped from both sides, so "08:30" matches a stored "0830". "8:30"
            ' becomes "830" and still misses "0830". The day is compared without its time, and any
            ' matching row counts.
            Return SQL.S(Of Integer)(BdItem.Ident,
                "SELECT COUNT(*) FROM " & InovarDal.DALIDENT.Tables.Horario & " WHERE FK_Turma = @turma AND FK_Disciplina = @disciplina AND Dia = @dia AND REPLACE(HoraInicio, ':', '') = @hora",
                SQL.Parameter("turma", idTurma), SQL.Parameter("disciplina", idDisciplina), SQL.Parameter("dia", dia.Date), SQL.Parameter("hora", If(horaInicio, "").Replace(":", ""))) > 0
        End Function
    End Class
End Namespace
