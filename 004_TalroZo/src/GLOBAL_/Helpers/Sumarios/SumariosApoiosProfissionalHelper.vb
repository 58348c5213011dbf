' Validates summaries for individual professional-course support sessions, both before they are
' opened for writing and before they are saved. The constructor stores the teacher, school, year,
' period bounds, client IP and restriction settings that both checks read. ValidaEscritaDeSumario
' loads or prepares one summary per group for a session and returns a single representative
' summary. ValidaGravacaoDeSumario checks the required fields, reruns that writing check, and then
' adds the save-time rules. Failures come back as messages on the returned
' DTOSumariosComValidacao.
Imports i9.Core.Extensions
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.Profissional
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico.PresencasProfessor

Namespace GLOBAL_.Helpers.Sumarios
    Public Class SumariosApoiosProfissionalHelper : Implements ISumariosHelper
        Public Property FK_Professor As Integer
        Public Property AnoLectivo As Integer
        Public Property FK_Escola As Integer
        Public Property IP As String
        ''' <summary>
        ''' Together with DataFim_3P, these are the bounds that a saved summary's date must fall
        ''' between.
        ''' </summary>
        Public Property DataInicio_1P As Date
        Public Property DataFim_3P As Date
        Public Property IgnorarRestricoesEscritaSumario As Boolean
        Public Property ProfissionalNumeroMaximoMinutosParaFazerSumario As Integer
        Public Property ProfissionalNumeroMaximoDiasParaFazerSumario As Integer
        Public Property ProfissionalUsarGamaIPs As Boolean
        Public Property ProfessorDCPodeAlterarSumarios As Boolean

        Public Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, IgnorarRestricoesEscritaSumario As Boolean, ProfissionalNumeroMaximoDiasParaFazerSumario As Integer, ProfissionalNumeroMaximoMinutosParaFazerSumario As Integer, ProfissionalUsarGamaIPs As Boolean, ProfessorDCPodeAlterarSumarios As Boolean, FK_Escola As Integer, IP As String)
            Me.FK_Professor = FK_Professor
            Me.AnoLectivo = AnoLectivo
            Me.DataInicio_1P = DataInicio1P
            Me.DataFim_3P = DataFim3P
            Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario
            Me.ProfissionalNumeroMaximoMinutosParaFazerSumario = ProfissionalNumeroMaximoMinutosParaFazerSumario
            Me.ProfissionalNumeroMaximoDiasParaFazerSumario = ProfissionalNumeroMaximoDiasParaFazerSumario
            Me.ProfissionalUsarGamaIPs = ProfissionalUsarGamaIPs
            Me.ProfessorDCPodeAlterarSumarios = ProfessorDCPodeAlterarSumarios
            Me.FK_Escola = FK_Escola
            Me.IP = IP
        End Sub

        ''' <summary>
        ''' Unpacks a timetable slot into the field-based overload. The slot's own FK_Professor
        ''' identifies the session, while the permission check below uses this class's FK_Professor.
        ''' </summary>
        Public Function ValidaEscritaDeSumario(horario As DTOHorarioDocenteConjunto) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario
            Return ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.FK_Professor, horario.FK_Disciplina, horario.Grupos, horario.AplicacaoOrigem)
        End Function
        ''' <summary>
        ''' Returns one summary even when there are several groups: the first new one if any group
        ''' lacks a stored record, otherwise the first group's. Its Grupos is then set to all
        ''' requested groups.
        ''' </summary>
        Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_Professor As Integer, FK_Disciplina As Integer, Grupos As IEnumerable(Of String), AplicacaoOrigem As AppItem) As DTOSumariosComValidacao

            Dim apoioIndServ = New ProfissionalApoiosService
            Dim sumarios As New List(Of DTOSumariosComValidacao)
            Dim sumario As DTOSumariosComValidacao

            Dim descricaoSumario = ""
            Dim existeSemSumario = False
            ' Holds the key of the last group found with a stored summary. That key is the one
            ' checked for edit permission.
            Dim existeComSumario = 0

            Dim ValidateResult As New List(Of String)

            ' Dia = Nothing matches the default date, so an unset date fails here.
            If Dia = Nothing OrElse String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then _
                ValidateResult.Add("Data inválida")
            If FK_Professor = Nothing OrElse FK_Disciplina = Nothing OrElse Not Grupos.HasItems Then _
                ValidateResult.Add("Não é possível determinar o sumário para os dados indicados")
            If Not SubSistema.TemProfissional() Then _
                ValidateResult.Add("O programa Profissional não está disponível")

            ' On invalid input no lookup runs, and a fresh summary is returned carrying only these
            ' errors.
            If ValidateResult.Any Then
                sumario = New DTOSumariosComValidacao
                sumario.GuardaValidacaoSumario(False, False, False, False, ValidateResult)
            Else
                ''Obtem Sumarios ou cria Sumario novo caso não tenha
                For Each g In Grupos
                    ' The result's fields are read without a null check. An empty Pk_SumarioApoio
                    ' is treated as "no stored summary yet".
                    Dim aux = apoioIndServ.Get_SumarioApoioIndividual(FK_Professor, FK_Disciplina, g, Dia, HoraInicio, AnoLectivo)

                    Dim siglaAux = If(String.IsNullOrWhiteSpace(aux.DescricaoSumario), "", aux.DescricaoSumario)
                    ' The last non-blank description among the groups wins. It is later copied to
                    ' groups whose description is blank, so the groups of one session share a
                    ' single text.
                    If siglaAux.Trim <> "" Then descricaoSumario = siglaAux.Trim

                    ' New records get the session date, teacher, discipline and group here, with
                    ' DataGravacao set to the current time.
                    If aux.Pk_SumarioApoio = Nothing Then
                        ''indicamos que estamos a criar Sumario
                        existeSemSumario = True
                        aux.DataSumario = Dia
                        aux.DataSumarioTexto = Dia.To_ddmmyyyy_ZeroPadded
                        aux.DataGravacao = Now
                        aux.Fk_Professor = FK_Professor
                        aux.Fk_Disciplina = FK_Disciplina
                        aux.Grupo = g
                    Else
                        existeComSumario = aux.Pk_SumarioApoio
                    End If
                    sumarios.Add(New DTOSumariosComValidacao(aux, HoraInicio, HoraTermo))
                Next

                If descricaoSumario <> "" Then
                    For Each a In sumarios.Where(Function(x) If(String.IsNullOrWhiteSpace(x.DescricaoSumario), "", x.DescricaoSumario).Trim = "")
                        a.DescricaoSumario = descricaoSumario
                    Next
                End If

                ' Example: groups A and B, where A is stored with key 12 and text "Revisões" and B
                ' has none. B receives "Revisões", becomes the returned summary, and only the
                ' date-range check applies.
                If existeSemSumario Then
                    sumario = sumarios.FirstOrDefault(Function(x) x.PK_Sumario = Nothing)
                    If Not ProfissionalApoiosService.VerificaApoioDentroData(Dia, Grupos, FK_Professor, FK_Disciplina) Then
                        ValidateResult.Add("A data selecionada não se enquadra nas horarios de início e termo dos apoios em causa.")
                    End If
                Else
                    sumario = sumarios.FirstOrDefault
                    ' Runs only when every group already has a record, and it checks the last key
                    ' found, with the class-level teacher, IP and limits.
                    Dim podeEliminarOuEditar = ProfissionalApoiosService.VerificaPodeEliminarOuEditarSumarioApoio(existeComSumario, Me.FK_Professor, AnoLectivo, FK_Escola, IP, ProfissionalNumeroMaximoDiasParaFazerSumario, ProfissionalNumeroMaximoMinutosParaFazerSumario, IgnorarRestricoesEscritaSumario, ProfissionalUsarGamaIPs)
                    If Not podeEliminarOuEditar.IsValid Then
                        ValidateResult.Add(podeEliminarOuEditar.Message)
                    End If
                End If

                ' Drops blank messages, such as an empty Message from the permission check, so
                ' they do not count as errors.
                ValidateResult.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))

                ' The first flag is True only when every group already had a stored summary.
                If ValidateResult.Any Then sumario.GuardaValidacaoSumario(Not existeSemSumario, False, False, False, ValidateResult)
                sumario.Grupos = Grupos.ToList
            End If
            Return sumario
        End Function
        ''' <summary>
        ''' Save-time validation. It first rejects incomplete input, then reuses the writing check,
        ''' and finally gathers every failed rule into Erros.
        ''' </summary>
        Public Function ValidaGravacaoDeSumario(sumario As DTOSumariosComValidacao) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaGravacaoDeSumario
            Dim validacoes As New Dictionary(Of String, Boolean)

            If String.IsNullOrWhiteSpace(sumario.Grupo) OrElse
                sumario.FK_Professor = Nothing OrElse
                sumario.FK_Disciplina = Nothing OrElse
                sumario.DataSumario = Nothing OrElse
                String.IsNullOrWhiteSpace(sumario.HoraInicio) OrElse
                String.IsNullOrWhiteSpace(sumario.HoraTermo) Then

                ' Returns at once, because the checks below need all of these fields.
                sumario.GuardaValidacaoSumario(False, False, False, False, ({"Falta preencher informações do sumário!"}))
                Return sumario
            End If

            ' The rebuilt summary carries stored values, so the caller's description and hours are
            ' copied onto it before validating.
            Dim validaSumario = ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Professor, sumario.FK_Disciplina, sumario.Grupos, sumario.Aplicacao)
            validaSumario.DescricaoSumario = sumario.DescricaoSumario
            validaSumario.HoraInicio = sumario.HoraInicio
            validaSumario.HoraTermo = sumario.HoraTermo

            ' Errors from the writing check stop here, before the save rules run.
            If validaSumario.TemErros Then Return validaSumario

            Dim DataInicio As Date = DataInicio_1P
            Dim DataFim As Date = DataFim_3P
            Dim DataHoraSumario As Date = validaSumario.DataSumario.Date.AddTime(validaSumario.HoraInicio)

            Dim presencaServ = New PresencaService
            Dim apoioIndServ = New BriteRix.DAL.ApoiosService

            ' Each entry maps a message to True when its check fails. Assigning the same message
            ' key twice overwrites the earlier result.
            validacoes("A data do sumário tem que estar compreendido entre '" & DataInicio & "' e '" & DataFim & "'.") = Not validaSumario.DataSumario.IsBetween(DataInicio, DataFim)
            ' Sunday dates are rejected.
            validacoes("Data do sumário inválida.") = validaSumario.DataSumario.DayOfWeek = DayOfWeek.Sunday
            validacoes("Tempo letivo inválido.") = (String.IsNullOrWhiteSpace(validaSumario.HoraInicio) OrElse String.IsNullOrWhiteSpace(validaSumario.HoraTermo)) OrElse validaSumario.FK_TempoLectivo = Nothing
            validacoes("Não escreveu o sumário.") = String.IsNullOrWhiteSpace(Trim(validaSumario.DescricaoSumario))
            ' validacoes("Tempo letivo inválido.") = Nothing compares the Boolean with its default
            ' False. As a result, the occupancy lookup runs only for new summaries whose time slot
            ' is valid.
            validacoes("Este dia e tempo já estão ocupados.") = validaSumario.PK_Sumario = Nothing AndAlso
                        validacoes("Tempo letivo inválido.") = Nothing AndAlso
                        Not apoioIndServ.VerificaSePodeGravarSumariosApoioIndividuais(validaSumario.DataSumario, validaSumario.FK_TempoLectivo, validaSumario.Grupo, validaSumario.FK_Professor, validaSumario.FK_Disciplina)
            validacoes("A data selecionada não se enquadra nas datas de início e termo do apoio em causa.") =
                        Not ProfissionalApoiosService.VerificaApoioDentroData(validaSumario.DataSumario.Date, {validaSumario.Grupo}, validaSumario.FK_Professor, validaSumario.FK_Disciplina)

            ' The time-window check is skipped when either restriction override is set.
            If Not IgnorarRestricoesEscritaSumario AndAlso Not ProfessorDCPodeAlterarSumarios Then
                ' PK_Sumario > Nothing tells the service whether the summary already exists, since
                ' Nothing is zero for a numeric key.
                Dim podeEditarSumario = TalroZo.Profissional.SumariosService.VerificaDataValidadeSumario(DataHoraSumario, DataInicio, DataFim, validaSumario.FK_Turma, validaSumario.FK_Disciplina, validaSumario.PK_Sumario > Nothing, AnoLectivo, FK_Escola, ProfissionalNumeroMaximoDiasParaFazerSumario)
                validacoes(podeEditarSumario.Message) = Not podeEditarSumario.IsValid
            End If

            ' Every message returned by Utils.ValidaRegrasAGSE is recorded as a failed check.
            For Each regra In Utils.ValidaRegrasAGSE(validaSumario)
                validacoes(regra) = True
            Next

            Dim validacoesFalhadas = Utils.BadDataResult(validacoes)
            If validacoesFalhadas.Any Then
                validaSumario.Erros.AddRange(validacoesFalhadas)
                ' Any failure blocks editing. Opening is still allowed only when the summary
                ' already exists.
                validaSumario.PodeEditar = False
                validaSumario.PodeAbrir = validaSumario.PK_Sumario > Nothing
            End If

            Return validaSumario
        End Function

    End Class
End Namespace
