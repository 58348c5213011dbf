' Decides whether a teacher may write, and then save, a summary for an individual support session,
' returning a summary DTO that carries the validation outcome. ValidaEscritaDeSumario loads the
' stored summary for each group, then applies date-window, support-period, new-limit and clash
' checks according to whether any group still lacks a stored summary, and finally confirms the
' start time is among the allowed slots. ValidaGravacaoDeSumario reruns that validation on an
' incoming summary and adds content checks. Both read the teacher, school year, period bounds and
' limit settings held in the properties.
Imports TalroZo.EnsinoBasico
Imports System.Web
Imports System.Web.Security
Imports System.Security.Principal

Namespace GLOBAL_.Helpers.Sumarios

    ''' <summary>
    ''' Valida a criação de sumário para an alunos individuais
    ''' </summary>
    Public Class SumariosApoiosAlunosHelper
        Implements ISumariosHelper

        Public Property FK_Professor As Integer
        Public Property AnoLectivo As Integer
        Public Property VeSeAlunoJaTemSumario As Boolean
        Public Property NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer
        Public Property NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer
        Public Property DataInicio_1P As Date
        Public Property DataFim_3P As Date
        ''' <summary>
        ''' When True, the non-lective window check becomes a plain period-interval check for new
        ''' summaries, and no date checks run when every group already has a stored summary.
        ''' </summary>
        Public Property IgnorarRestricoesEscritaSumario As Boolean

        ''' <summary>
        ''' VeSeAlunoJaTemSumario is the fifth argument here, not the third as in the property
        ''' order, so callers must match this parameter order.
        ''' </summary>
        Public Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, VeSeAlunoJaTemSumario As Boolean, IgnorarRestricoesEscritaSumario As Boolean, NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer, NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer)
            Me.FK_Professor = FK_Professor
            Me.AnoLectivo = AnoLectivo
            Me.DataInicio_1P = DataInicio1P
            Me.DataFim_3P = DataFim3P
            Me.VeSeAlunoJaTemSumario = VeSeAlunoJaTemSumario
            Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario
            Me.NumeroMaximoDiasParaFazerSumarioNaoLetivo = NumeroMaximoDiasParaFazerSumarioNaoLetivo
            Me.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = NumeroMaximoMinutosParaFazerSumarioNaoLetivo
        End Sub


        ''' <summary>
        ''' Unpacks a schedule entry into the explicit overload. The entry's own FK_Professor is
        ''' forwarded, while later steps of the overload also read Me.FK_Professor.
        ''' </summary>
        Public Function ValidaEscritaDeSumario(horario As DALDTOs.DTOHorarioDocenteConjunto) As DALDTOs.DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario
            Return ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.FK_Professor, horario.FK_Disciplina, horario.Grupos, horario.Disciplina, horario.AplicacaoOrigem)
        End Function

        Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_Professor As Integer, FK_Disciplina As Integer, Grupos As IEnumerable(Of String), Disciplina As String, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As DALDTOs.DTOSumariosComValidacao
            Dim sumarioService As New SumariosService
            Dim proService As New ProfessorServiceNovoLayout
            Dim horarioService As New HorariosService
            Dim sums As New List(Of DALDTOs.DTOSumariosComValidacao)
            Dim GrupoInicial As DALDTOs.DTOSumariosComValidacao
            Dim erros As New List(Of String)

            ' A Date compared with Nothing is compared with its default value, so an unset day
            ' counts as invalid. Both input checks run before the early return, so both messages
            ' can be reported together.
            If Dia = Nothing OrElse String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then erros.Add("Data inválida")
            If FK_Professor = 0 OrElse FK_Disciplina = 0 OrElse Not Grupos.HasItems Then erros.Add("Não é possível determinar o sumário para os dados indicados")

            If erros.Any Then Return DALDTOs.DTOSumariosComValidacao.NovoSumarioInvalido(erros)

            ' Dia.Date drops any time of day already on Dia, so the full timestamps depend only on
            ' the hour strings.
            Dim horaInicioCompleta = Dia.Date.AddTime(HoraInicio)
            Dim horaTermoCompleta = Dia.Date.AddTime(HoraTermo)


            Dim dataInicioSeleccionada = DataInicio_1P
            Dim dataFimSeleccionada = DataFim_3P

            Dim ComNovoLimite As Boolean = False
            Dim PodeMarcarFaltas As Boolean = False

            ' One DTO per group is built from the stored support summary for that slot. A
            ' description found on a group is copied back to earlier groups that had none.
            ' Example: groups A (empty), B ("X"), C (empty) leave A with "X" and C empty.
            For Each grupo In Grupos
                Dim sum As New DALDTOs.DTOSumariosComValidacao(sumarioService.Get_SumarioApoioIndividual(FK_Professor, FK_Disciplina, grupo, Dia, HoraInicio))
                sum.Grupo = grupo
                If Not String.IsNullOrWhiteSpace(sum.DescricaoSumario) AndAlso sum.DescricaoSumario.Trim <> "" Then
                    For Each x In sums.Where(Function(s) String.IsNullOrWhiteSpace(s.DescricaoSumario) OrElse s.DescricaoSumario.Trim = "")
                        x.DescricaoSumario = sum.DescricaoSumario
                    Next
                End If
                sums.Add(sum)
            Next

            Dim apoioDentroDataSeleccionada As Boolean = proService.VerificaApoioDentroData(Dia, Grupos, FK_Professor, FK_Disciplina)
            ' Defaults to the first group; it is replaced below when some group has no stored
            ' summary. It is non-null whenever Grupos passed the check above.
            GrupoInicial = sums.FirstOrDefault

            'CORRIGIDA O VALIDAÇÂO DO SUMÁRIO, QUANDO POSSUI DATA INFERIOR/SUPERIOR 96612
            If sums.Any(Function(x) x.PK_Sumario = 0) Then
                ' A PK_Sumario of 0 means that group has no stored summary, so this is a new write
                ' and the support's date range is checked first.
                If Not apoioDentroDataSeleccionada Then
                    erros.Add("A data selecionada não se enquadra nas datas de início e termo dos apoios em causa.")
                Else
                    If IgnorarRestricoesEscritaSumario Then
                        ' Only the period-interval message is added here. Blank messages are
                        ' stripped before errors are counted, so a check that returns an empty
                        ' message adds no error.
                        erros.Add(Utils.ValidaDataSumarioNoIntervalo(Dia, dataInicioSeleccionada, dataFimSeleccionada).Message)
                    Else
                        'Faz sentido validar sumario
                        Dim result = SumariosService.VerificaDataValidadeSumarioNaoLectivo(horaInicioCompleta, dataInicioSeleccionada, dataFimSeleccionada, False, NumeroMaximoDiasParaFazerSumarioNaoLetivo, NumeroMaximoMinutosParaFazerSumarioNaoLetivo, AnoLectivo)
                        If Not result.IsValid Then
                            'verificar se ha novos limites
                            Dim RNovosLimites = (New NovosLimitesParaSumarioService).GetNovoLimite(0, FK_Disciplina, 0, horaInicioCompleta, horaTermoCompleta, FK_Professor, 0, ModalidadeDeEnsino.Regular)
                            ' A new limit counts only while its deadline (Item1) is still in the
                            ' future. It then forgives the failed window check, and Item2 decides
                            ' whether absences may be marked. Otherwise the original window
                            ' message is kept.
                            If Not IsNothing(RNovosLimites) AndAlso RNovosLimites.Item1 > Now Then
                                ComNovoLimite = True
                                PodeMarcarFaltas = RNovosLimites.Item2
                            Else
                                erros.Add(result.Message)
                            End If
                        End If
                    End If
                End If

                ' Runs whatever the earlier outcome, so its message adds to any already collected.
                If Not ApoiosService.VerificaSePodeFazerSumario(Me.FK_Professor, FK_Disciplina, Grupos, Dia, HoraInicio, HoraTermo) Then erros.Add("Não é possível escrever sumário para a data selecionada.")


                ' Only the first group is checked for students already summarised at the same
                ' time.
                If VeSeAlunoJaTemSumario Then erros.Add(proService.VerificaSeHaAlunosGrupoApoioSumariadosAMesmaHora(horaInicioCompleta, HoraInicio, Grupos.FirstOrDefault, FK_Disciplina, FK_Professor, AnoLectivo).Message)


                ' The branch condition guarantees this finds a group without a stored summary.
                ' That DTO is stamped with the requested slot and the current time as the save
                ' time.
                GrupoInicial = sums.FirstOrDefault(Function(x) x.PK_Sumario = 0)
                GrupoInicial.DataSumario = Dia
                GrupoInicial.DataGravacao = Now
                GrupoInicial.Disciplina = Disciplina
                GrupoInicial.FK_Professor = Me.FK_Professor
                GrupoInicial.FK_Disciplina = FK_Disciplina
                GrupoInicial.HoraInicio = HoraInicio
                GrupoInicial.HoraTermo = HoraTermo
                GrupoInicial.ComNovoLimite = ComNovoLimite
                GrupoInicial.PodeMarcarFaltas = PodeMarcarFaltas

                ' Validation is stored only when non-blank messages remain; otherwise GrupoInicial
                ' keeps whatever state it was built with.
                erros.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))
                If erros.Any Then
                    GrupoInicial.GuardaValidacaoSumario(False, False, ComNovoLimite, PodeMarcarFaltas, erros)
                End If


            Else

                ' Every group already has a stored summary here, and the first group stands for
                ' the result.
                If Not IgnorarRestricoesEscritaSumario Then
                    If Not apoioDentroDataSeleccionada Then
                        erros.Add("A data selecionada não se enquadra nas datas de início e termo dos apoios em causa.")
                    Else
                        erros.Add(SumariosService.VerificaDataValidadeSumarioNaoLectivo(horaInicioCompleta, dataInicioSeleccionada, dataFimSeleccionada, True, NumeroMaximoDiasParaFazerSumarioNaoLetivo, NumeroMaximoMinutosParaFazerSumarioNaoLetivo, AnoLectivo).Message)
                    End If

                    erros.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))
                    If erros.Any Then
                        GrupoInicial.GuardaValidacaoSumario(True, False, ComNovoLimite, PodeMarcarFaltas, erros)
                    End If
                End If

            End If

            ' The slot lookup runs only if nothing failed so far. The start timestamp must equal
            ' one returned DataInicio exactly, e.g. 10:00 fails if only 09:50 is offered.
            If Not GrupoInicial.TemErros Then
                Dim sqhm = horarioService.Get_QuandoProfessorApoioPodeFazerSumario(GrupoInicial.PK_Sumario, FK_Professor, FK_Disciplina, Grupos, dataInicioSeleccionada, dataFimSeleccionada, IgnorarRestricoesEscritaSumario, AnoLectivo)
                If Not sqhm.Any(Function(x) x.DataInicio = horaInicioCompleta) Then
                    GrupoInicial.GuardaValidacaoSumario(False, False, ComNovoLimite, PodeMarcarFaltas, {"Não é possível escrever sumário para a data desejada."})
                End If
            End If

            ' The full group list travels on the result so that a later save can pass
            ' sumario.Grupos back into the write validation.
            GrupoInicial.Grupos = Grupos.ToList

            Return GrupoInicial

        End Function

        Public Function ValidaGravacaoDeSumario(sumario As DALDTOs.DTOSumariosComValidacao) As DALDTOs.DTOSumariosComValidacao Implements ISumariosHelper.ValidaGravacaoDeSumario
            Dim proService As New ProfessorServiceNovoLayout
            Dim erros As New Dictionary(Of String, Boolean)

            ' Any missing key field rejects the save at once, without running the write
            ' validation.
            If String.IsNullOrWhiteSpace(sumario.Grupo) OrElse sumario.FK_Professor = 0 OrElse sumario.FK_Disciplina = 0 OrElse sumario.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(sumario.HoraInicio) OrElse String.IsNullOrWhiteSpace(sumario.HoraTermo) Then
                sumario.GuardaValidacaoSumario(False, False, False, False, {"Falta preencher informações do sumário!"})
                Return sumario
            End If

            ' The write validation returns a fresh DTO. Only the description is carried over from
            ' the incoming summary, so other edits on it are not kept.
            Dim mysum As DALDTOs.DTOSumariosComValidacao = ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Professor, sumario.FK_Disciplina, sumario.Grupos, sumario.Disciplina, sumario.Aplicacao)
            mysum.DescricaoSumario = sumario.DescricaoSumario


            ' Write-stage errors stop the save before the content checks run.
            If mysum.TemErros Then Return mysum

            Dim dataInicioSeleccionada = DataInicio_1P
            Dim dataFimSeleccionada = DataFim_3P

            ' Each key is a message and its value marks whether it applies. Assigning by key means
            ' a message that is produced twice is kept once.
            erros("Não escreveu o sumário.") = String.IsNullOrWhiteSpace(mysum.DescricaoSumario)
            If mysum.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(mysum.HoraInicio) OrElse String.IsNullOrWhiteSpace(mysum.HoraTermo) Then
                erros("Não selecionou o tempo.") = True
            Else
                ' Both hour strings are parsed as times on the same day, so a negative minute
                ' difference means the end comes first. For example, 10:00 to 09:30 gives -30 and
                ' an error, while equal times pass.
                erros("A data de início não pode ser maior que a de termo.") = DateDiff(DateInterval.Minute, DateTime.Parse(mysum.HoraInicio), DateTime.Parse(mysum.HoraTermo)) < 0
            End If


            For Each eZ As String In Utils.ValidaRegrasAGSE(mysum)
                erros(eZ) = True
            Next

            ' If BadDataResult returns any messages, they are appended and editing is blocked.
            ' Opening stays allowed only when the summary already has a stored key.
            Dim BadDataList As IEnumerable(Of String) = Utils.BadDataResult(erros)
            If BadDataList.Any Then
                mysum.Erros.AddRange(BadDataList)
                mysum.PodeEditar = False
                mysum.PodeAbrir = mysum.PK_Sumario > 0
            End If

            Return mysum

        End Function
    End Class

End Namespace
