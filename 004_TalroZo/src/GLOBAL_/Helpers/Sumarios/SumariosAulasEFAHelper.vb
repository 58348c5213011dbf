Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace GLOBAL_.Helpers.Sumarios
    ''' <summary>
    ''' Decides whether a teacher may write and save an EFA lesson summary, as the other summary
    ''' helpers do: the summary of the slot (EducacaoFormacaoAdultos.SumarioService.Get_Sumario), the
    ''' class still open, and for teachers the term dates and, when the school uses it, the address
    ''' range.
    ''' </summary>
    Public Class SumariosAulasEFAHelper
        Implements ISumariosHelper

        ''' <summary>
        ''' The constructor fills these properties, and both validations read them. A zero
        ''' FK_Professor makes every write check fail with the "cannot determine" message.
        ''' </summary>
        Public Property FK_Professor As Integer
        Public Property AnoLectivo As Integer
        Public Property DataInicio_1P As Date
        Public Property DataFim_3P As Date
        Public Property IgnorarRestricoesEscritaSumario As Boolean
        Public Property EFAUsarGamaIPs As Boolean
        Public Property FK_Escola As Integer
        Public Property IP As String
        Public Property IsProfessor As Boolean

        Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, IgnorarRestricoesEscritaSumario As Boolean, EFAUsarGamaIPs As Boolean, FK_Escola As Integer, IP As String, IsProfessor As Boolean)
            Me.FK_Professor = FK_Professor
            Me.AnoLectivo = AnoLectivo
            Me.DataInicio_1P = DataInicio1P
            Me.DataFim_3P = DataFim3P
            Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario
            Me.EFAUsarGamaIPs = EFAUsarGamaIPs
            Me.FK_Escola = FK_Escola
            Me.IP = IP
            Me.IsProfessor = IsProfessor
        End Sub

        ''' <summary>
        ''' Only the day, hours, class and subject of the timetable slot are used here. The shift
        ''' offer is ignored in EFA.
        ''' </summary>
        Public Function ValidaEscritaDeSumario(horario As DTOHorarioDocenteConjunto) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario
            Return ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.FK_Turma, horario.FK_Disciplina)
        End Function

        Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_Turma As Integer, FK_Disciplina As Integer) As DTOSumariosComValidacao
            Dim erros As New List(Of String)
            ' Both input checks run before the early return, so a bad date and missing ids are
            ' reported together. Dia = Nothing matches the default Date value.
            If Dia = Nothing OrElse String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then erros.Add("Data inválida")
            If FK_Professor = 0 OrElse FK_Disciplina = 0 OrElse FK_Turma = 0 Then erros.Add("Não é possível determinar o sumário para os dados indicados")
            If erros.Any() Then Return DTOSumariosComValidacao.NovoSumarioInvalido(erros)

            ' A PK_Sumario of 0 means the slot has no stored summary yet, so the current teacher
            ' becomes its owner. An existing summary keeps the teacher it was loaded with.
            Dim sumario As New DTOSumariosComValidacao(EducacaoFormacaoAdultos.SumarioService.Get_Sumario(FK_Disciplina, FK_Turma, Dia, HoraInicio, HoraTermo))
            sumario.Aplicacao = AppItem.EFA
            sumario.TipoDeEnsino = ModalidadeDeEnsino.EFA
            If sumario.PK_Sumario = 0 Then sumario.FK_Professor = FK_Professor

            Dim turma = InovarDal.DataAcessFactorys.EFAFactory.GetTurmaById(FK_Turma)
            ' A finished class stops here, before the teacher checks. Only the first flag follows
            ' PK_Sumario > 0, so an existing summary stays viewable and nothing is editable.
            If turma IsNot Nothing AndAlso turma.Termo Then
                sumario.GuardaValidacaoSumario(sumario.PK_Sumario > 0, False, False, False, {"A turma está terminada: os seus sumários já não podem ser alterados."})
                Return sumario
            End If

            ' Each check's Message is added whether it passed or not. RemoveAll then drops the
            ' blank ones, so only non-blank messages count as errors.
            If IsProfessor AndAlso Not IgnorarRestricoesEscritaSumario Then
                erros.Add(Utils.ValidaDataSumarioNoIntervalo(Dia, DataInicio_1P, DataFim_3P).Message)
                If EFAUsarGamaIPs Then erros.Add(SumariosService.VerificaSeIPValido(FK_Turma, AppItem.EFA, IP, FK_Escola).Message)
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
            ' caller's own object with all four flags False.
            If sumario.FK_Disciplina = 0 OrElse sumario.FK_Turma = 0 OrElse sumario.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(sumario.HoraInicio) OrElse String.IsNullOrWhiteSpace(sumario.HoraTermo) Then
                sumario.GuardaValidacaoSumario(False, False, False, False, {"Falta preencher informações do sumário!"})
                Return sumario
            End If
            ' The result is rebuilt from the stored slot, and only the caller's text and module
            ' are copied onto it. Any other field the caller changed is not carried over.
            Dim validado = ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Turma, sumario.FK_Disciplina)
            validado.DescricaoSumario = sumario.DescricaoSumario
            validado.FK_Modulo = sumario.FK_Modulo
            ' Slot errors end validation here, so text and certification rules are only checked on
            ' a writable slot.
            If validado.TemErros Then Return validado

            ' Each key is an error message and its value says whether it applies. A message
            ' produced twice collapses into one key.
            Dim validacoes As New Dictionary(Of String, Boolean)
            Dim texto = Utils.ValidaTextoSumarioVazioOuTemEnters(validado.DescricaoSumario)
            If Not texto.IsValid Then validacoes(texto.Message) = True
            validacoes("A hora de termo tem de ser posterior à hora de início.") = Not SumarioTemHorasValidas(validado.HoraInicio, validado.HoraTermo)
            For Each erro As String In Utils.ValidaRegrasAGSE(validado)
                validacoes(erro) = True
            Next
            Dim erros = Utils.BadDataResult(validacoes)
            ' Failed text or hour rules block editing, while an existing summary can still be
            ' opened.
            If erros.Any() Then
                validado.Erros.AddRange(erros)
                validado.PodeEditar = False
                validado.PodeAbrir = validado.PK_Sumario > 0
            End If
            Return validado
        End Function

        ''' <summary>Both hours read as times and the end comes after the start.</summary>
        Friend Shared Function SumarioTemHorasValidas(horaInicio As String, horaTermo As String) As Boolean
            ' The end must be strictly later and both hours are compared as times, not as strings.
            ' For example, "9:00" to "10:30" passes, and "10:00" to "10:00" fails. A null hour
            ' becomes "" and fails to parse.
            Dim i, t As TimeSpan
            Return TimeSpan.TryParse(If(horaInicio, "").Trim(), i) AndAlso TimeSpan.TryParse(If(horaTermo, "").Trim(), t) AndAlso t > i
        End Function
    End Class
End Namespace
