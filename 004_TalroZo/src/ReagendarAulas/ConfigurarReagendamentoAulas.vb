' Stores one settings object for extra-lesson requests and lesson rescheduling under a fixed
' persistence key, and checks candidate dates against those settings. Get loads the stored model
' or falls back to defaults, and Save writes it back under the same key. Each public check builds
' a list of Portuguese refusal messages from small private checks: past date, holiday, minimum
' lead time and pending requests. The list is empty when no check fails. The swap check runs the
' reschedule check on both dates, then applies the distance, same-week or same-period rules.
Imports MilaLia.Core.Extensions

Namespace ReagendarAulas
Public Class ConfigurarReagendamentoAulas
    ''' <summary>
    ''' Get and Save use this one key, so they always read and write the same stored model.
    ''' </summary>
    Const Key = "ConfiguracaoReagendamentoDeAulas"

    ''' <summary>
    ''' When nothing is stored, deserialization yields Nothing and a fresh instance with the
    ''' property defaults is returned, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function [Get]() As ConfiguracaoReagendamentoDeAulas
        Dim c = NewModelPersistence.DeSerializeModel(Of ConfiguracaoReagendamentoDeAulas)(Key)
        If c Is Nothing Then
            c = New ConfiguracaoReagendamentoDeAulas()
        End If
        Return c
    End Function

    ''' <summary>
    ''' Replaces the model stored under Key. Changes made to an instance returned by Get only take
    ''' effect for other readers after it is passed here.
    ''' </summary>
    Public Shared Sub Save(c As ConfiguracaoReagendamentoDeAulas)
        NewModelPersistence.SerializeModel(Of ConfiguracaoReagendamentoDeAulas)(c, Key)
    End Sub

    Public Class ConfiguracaoReagendamentoDeAulas

        Const MsgRecusaPedidoDataAnterior As String = "Não pode {0} de {1} para datas anteriores à atual."

        ''' <summary>
        ''' Placeholders are action, type, days, hours and minutes. VerificaAntecedencia fills the
        ''' last three from a TimeSpan built from the lead time in minutes.
        ''' </summary>
        Const MsgRecusaAntecedencia As String = "{0} de {1} tem de ser feito com {2} dias {3} horas {4} minutos de antecedência antes da data pretendida."

        Const MsgNaoPermitido As String = "Esta opção não é permitida!"
        Const MsgFeriado As String = "A data escolhida é um feriado!"
        Const MsgTemPedidosPendentes As String = "Já tem um pedido pendente para o momento escolhido!"

        Public Property PodePedirAulasExtra() As Boolean = False
        ''' <summary>
        ''' Lead times are held as text and read as whole minutes, e.g. "2880" is 2 days. Blank or
        ''' non-numeric text disables the lead-time check and the matching Adiciona method.
        ''' </summary>
        Public Property AntecedenciaPedirAulasExtra() As String = ""
        Public Property AntecedenciaAprovarAulasExtra() As String = ""

        Public Property PodePedirReagendamento() As Boolean = False
        Public Property AntecedenciaPedirReagendamento() As String = ""
        Public Property AntecedenciaAprovarReagendamento() As String = ""

        ''' <summary>
        ''' Read as minutes too: it goes through AddMinutes and TimeSpan.FromMinutes in the swap
        ''' check. It is ignored when empty, non-numeric or not above zero.
        ''' </summary>
        Public Property MaximoDeDiasEntreAulaReagendar() As String = ""

        Public Property NenhumaRetricao() As Boolean = False
        ''' <summary>
        ''' When True, a swap must stay inside the origin's week and RestringirPeriodo is never
        ''' consulted. When False, the academic-year and period rules apply instead.
        ''' </summary>
        Public Property RestringirSemana() As Boolean = True
        Public Property RestringirPeriodo() As Boolean = False

        Public Property ListaNotificacoes() As New List(Of String)

        ''' <summary>
        ''' Adds the configured minutes to the date, or returns it unchanged when the text is not an
        ''' integer. With "1440", Monday 10:00 becomes Tuesday 10:00. Negative text parses too and
        ''' moves the date earlier.
        ''' </summary>
        Public Function AdicionaAntecedenciaPedirAulaExtra(data As Date) As Date
            Dim antecedencia As Integer
            If Integer.TryParse(AntecedenciaPedirAulasExtra.Trim, antecedencia) = False Then
                Return data
            End If
            Return data.AddMinutes(antecedencia)
        End Function

        ''' <summary>
        ''' Same pattern as above, using the extra-lesson approval lead time.
        ''' </summary>
        Public Function AdicionaAntecedenciaAprovarAulaExtra(data As Date) As Date
            Dim antecedencia As Integer
            If Integer.TryParse(AntecedenciaAprovarAulasExtra.Trim, antecedencia) = False Then
                Return data
            End If
            Return data.AddMinutes(antecedencia)
        End Function

        ''' <summary>
        ''' Same pattern, using the reschedule request lead time.
        ''' </summary>
        Public Function AdicionaAntecedenciaPedirReagendamento(data As Date) As Date
            Dim antecedencia As Integer
            If Integer.TryParse(AntecedenciaPedirReagendamento.Trim, antecedencia) = False Then
                Return data
            End If
            Return data.AddMinutes(antecedencia)
        End Function

        ''' <summary>
        ''' Same pattern, using the reschedule approval lead time.
        ''' </summary>
        Public Function AdicionaAntecedenciaAprovarReagendamento(data As Date) As Date
            Dim antecedencia As Integer
            If Integer.TryParse(AntecedenciaAprovarReagendamento.Trim, antecedencia) = False Then
                Return data
            End If
            Return data.AddMinutes(antecedencia)
        End Function

        ''' <summary>
        ''' The permission flag comes from a freshly loaded stored configuration, not from this
        ''' instance, while the lead time comes from this instance. A denied permission returns only
        ''' MsgNaoPermitido and skips every other check.
        ''' </summary>
        Public Function DaMotivosParaNaoPoderPedirAulaParaEstaData(idProfessor As Integer, dataPedido As Date, dataAula As Date) As List(Of String)

            If ConfigurarReagendamentoAulas.Get().PodePedirAulasExtra = False Then
                Return New List(Of String) From {MsgNaoPermitido}
            End If
            ' Every check runs and its messages are appended, so one call can return several
            ' reasons at once.
            Dim l As New List(Of String)
            'DATAS
            l.AddRange(VerificaSeEDataAnterior(dataPedido, dataAula, "fazer pedidos", "aula extra"))

            'FERIADOS
            l.AddRange(VerificaSeEFeriado(dataAula))

            'ANTECEDENCIA
            l.AddRange(VerificaAntecedencia(AntecedenciaPedirAulasExtra, dataPedido, dataAula, "O pedido", "aula extra"))

            'JA TEM UM PEDIDO OU AULA DESTA DATA NO AR
            l.AddRange(VerificaSeTemPedidosAulasPendentes(idProfessor, dataAula))
            ' Either kind of pending request for the same teacher and date blocks the request, and
            ' both add the same message.
            l.AddRange(VerificaSeTemReagendamentosPendentes(idProfessor, dataAula))

            Return l

        End Function

        ''' <summary>
        ''' Approval has no permission flag and no pending-request checks. It differs from the
        ''' request check only in the dates compared and the lead time used.
        ''' </summary>
        Public Function DaMotivosParaNaoPoderAprovarAulaParaEstaData(dataTentativaAprovacao As Date, dataAula As Date) As List(Of String)

            Dim l As New List(Of String)

            'DATAS
            l.AddRange(VerificaSeEDataAnterior(dataTentativaAprovacao, dataAula, "aprovar um pedido", "aula extra"))

            'FERIADOS
            l.AddRange(VerificaSeEFeriado(dataAula))

            'ANTECEDENCIA
            l.AddRange(VerificaAntecedencia(AntecedenciaAprovarAulasExtra, dataTentativaAprovacao, dataAula, "A aprovação", "aula extra"))

            Return l

        End Function

        ''' <summary>
        ''' Mirrors the extra-lesson request check, but the permission is PodePedirReagendamento,
        ''' again read from stored configuration via Get.
        ''' </summary>
        Public Function DaMotivosParaNaoPoderReagendarAulaParaEstaData(idProfessor As Integer, dataPedido As Date, dataAula As Date) As List(Of String)

            If ConfigurarReagendamentoAulas.Get().PodePedirReagendamento = False Then
                Return New List(Of String) From {MsgNaoPermitido}
            End If

            Dim l As New List(Of String)

            'DATAS
            l.AddRange(VerificaSeEDataAnterior(dataPedido, dataAula, "fazer pedidos", "reagendamento"))

            'FERIADOS
            l.AddRange(VerificaSeEFeriado(dataAula))

            'ANTECEDENCIA
            l.AddRange(VerificaAntecedencia(AntecedenciaPedirReagendamento, dataPedido, dataAula, "O pedido", "reagendamento"))

            l.AddRange(VerificaSeTemReagendamentosPendentes(idProfessor, dataAula))
            l.AddRange(VerificaSeTemPedidosAulasPendentes(idProfessor, dataAula))

            Return l

        End Function

        ''' <summary>
        ''' Uses "um reagendamento" as the type text, unlike the "reagendamento" used in the request
        ''' check.
        ''' </summary>
        Public Function DaMotivosParaNaoPoderAprovarReagendarAulaParaEstaData(dataTentativaAprovacao As Date, dataAula As Date) As List(Of String)

            Dim l As New List(Of String)

            'DATAS
            l.AddRange(VerificaSeEDataAnterior(dataTentativaAprovacao, dataAula, "aprovar um pedido", "reagendamento"))

            'FERIADOS
            l.AddRange(VerificaSeEFeriado(dataAula))

            'ANTECEDENCIA
            l.AddRange(VerificaAntecedencia(AntecedenciaAprovarReagendamento, dataTentativaAprovacao, dataAula, "A aprovação", "um reagendamento"))

            Return l

        End Function

        ''' <summary>
        ''' Collects reasons why two lessons cannot swap dates. The earlier date and the later date
        ''' are each validated as a reschedule target, then distance and period rules apply.
        ''' </summary>
        Public Function DaMotivosParaEstaAulasNaoPoderemPermutar(idProfessor As Integer, dataOrigem As Date, dataDestino As Date, anoLetivo As Integer, idTurmaOrigem As Integer, idTurmaDestino As Integer, appOrigem As MilaLia.Core.Shared.AppItem, appDestino As MilaLia.Core.Shared.AppItem) As List(Of String)

            Dim l As New List(Of String)

            'ANTECEDENCIAS
            Dim ls As List(Of Date) = {dataOrigem, dataDestino}.ToList

            ' Both targets are checked against the current time, not a passed-in date. A failure
            ' common to both, such as a denied permission, therefore appears twice in the list.
            l.AddRange(DaMotivosParaNaoPoderReagendarAulaParaEstaData(idProfessor, Now, ls.Min()))
            l.AddRange(DaMotivosParaNaoPoderReagendarAulaParaEstaData(idProfessor, Now, ls.Max()))

            'MAXIMO DE DIAS RESPEITADO
            Dim maxDiasAux As Integer
            ' With "10080" (7 days), an origin of Monday 09:00 and a destination of next Monday
            ' 09:00 give Min+7d <= Max, so the swap is refused. A gap exactly equal to the maximum
            ' is refused. The method then returns early, keeping earlier messages and skipping the
            ' week and period checks.
            If MaximoDeDiasEntreAulaReagendar <> "" AndAlso Integer.TryParse(MaximoDeDiasEntreAulaReagendar, maxDiasAux) AndAlso maxDiasAux > 0 Then

                If ls.Min().AddMinutes(maxDiasAux) <= ls.Max() Then
                    Dim t = TimeSpan.FromMinutes(maxDiasAux)
                    l.Add("O reagendamento tem que respeitar uma distância máxima de {0} dias {1} horas {2} entre a aula de origem e a de destino.".FormatWith(t.Days, t.Hours, t.Minutes))
                    Return l
                End If
            End If

            'VERIFICAR SE ESTAO NO MESMO PERIODO
            If RestringirSemana Then
                ' The week is taken from the origin date, and only date parts are compared, so
                ' time of day does not matter.
                Dim usv = New TalroZo.GLOBAL_.UtilService()
                Dim datas = usv.DaDatasSemana(dataOrigem, False)
                If datas.Any(Function(x) x.Date = dataDestino.Date) = False Then
                    l.Add("O reagendamento de aulas só pode ser feito entre aulas da mesma semana.")
                    Return l
                End If
            Else

                ' The periods are read at indices 1 to 3, each with Item1 as start and Item2 as
                ' end. The checks below assume those three entries exist.
                Dim anoLetivoService As New TalroZo.EnsinoBasico.AnoLectivoService
                Dim periodosAnolectivos = anoLetivoService.DaDatasPeriodosAnoLectivo(anoLetivo, False)

                If Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurmaOrigem, appOrigem) Then
                    If RestringirPeriodo Then

                        Dim momentosOrigem = Semestres.MomentosAvaliacaoHelper.GetAllMomentosPrincipais(idTurmaOrigem, appOrigem)
                        ' The destination moments default to a deep copy of the origin's, so a
                        ' same-class swap is compared against the origin class's own moments.
                        Dim momentosDestino = Objects.DeepClone(momentosOrigem)
                        'PERMUTA ENTRE TURMAS
                        If idTurmaDestino > 0 And Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurmaDestino, appDestino) Then
                            momentosDestino = Semestres.MomentosAvaliacaoHelper.GetAllMomentosPrincipais(idTurmaDestino, appDestino)
                        End If
                        '------

                        Dim momentoOrigem = momentosOrigem.FirstOrDefault(Function(x As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo) dataOrigem.Date.IsBetween(x.Inicio.Date, x.Fim.Date))

                        ' If the origin date lies in no principal moment, no period message is
                        ' added.
                        If momentoOrigem IsNot Nothing Then
                            ' Moments are matched by Id, so the destination class must have a
                            ' moment with the origin moment's Id.
                            Dim momentoDestino = momentosDestino.FirstOrDefault(Function(x) x.Id = momentoOrigem.Id)
                            If momentoDestino Is Nothing Then
                                l.Add("Só é possível permutar com turmas que partilhem a mesma organização letiva (trimestral, semestral ou clássica).")
                            End If

                            If momentoDestino IsNot Nothing Then
                                If dataDestino.Date.IsBetween(momentoDestino.Inicio.Date, momentoDestino.Fim.Date) = False Then
                                    l.Add("O reagendamento de aulas só pode ser feito entre aulas do mesmo periodo.")
                                End If
                            End If

                        End If

                    Else

                        ' The message is added only when both dates fall outside the span from the
                        ' start of period 1 to the end of period 3. One date inside is enough to
                        ' pass.
                        If dataOrigem.Date.IsBetween(periodosAnolectivos(1).Item1.Date, periodosAnolectivos(3).Item2.Date) = False AndAlso dataDestino.Date.IsBetween(periodosAnolectivos(1).Item1.Date, periodosAnolectivos(3).Item2.Date) = False Then
                            l.Add("O reagendamento deve ser feito dentro do ano letivo.")
                        End If
                    End If

                Else
                    ' Classic three-period year: an origin in period k requires the destination in
                    ' the same period k. An origin outside all three periods adds nothing.
                    If RestringirPeriodo Then

                        If dataOrigem.Date.IsBetween(periodosAnolectivos(1).Item1.Date, periodosAnolectivos(1).Item2.Date) Then
                            If dataDestino.Date.IsBetween(periodosAnolectivos(1).Item1.Date, periodosAnolectivos(1).Item2.Date) = False Then
                                l.Add("O reagendamento de aulas só pode ser feito entre aulas do mesmo periodo.")
                            End If
                        ElseIf dataOrigem.Date.IsBetween(periodosAnolectivos(2).Item1.Date, periodosAnolectivos(2).Item2.Date) Then
                            If dataDestino.Date.IsBetween(periodosAnolectivos(2).Item1.Date, periodosAnolectivos(2).Item2.Date) = False Then
                                l.Add("O reagendamento de aulas só pode ser feito entre aulas do mesmo periodo.")
                            End If
                        ElseIf dataOrigem.Date.IsBetween(periodosAnolectivos(3).Item1.Date, periodosAnolectivos(3).Item2.Date) Then
                            If dataDestino.Date.IsBetween(periodosAnolectivos(3).Item1.Date, periodosAnolectivos(3).Item2.Date) = False Then
                                l.Add("O reagendamento de aulas só pode ser feito entre aulas do mesmo periodo.")
                            End If
                        End If

                    Else

                        ' Same whole-year rule as the semester branch: the swap fails only when
                        ' both dates are outside.
                        If dataOrigem.Date.IsBetween(periodosAnolectivos(1).Item1.Date, periodosAnolectivos(3).Item2.Date) = False AndAlso dataDestino.Date.IsBetween(periodosAnolectivos(1).Item1.Date, periodosAnolectivos(3).Item2.Date) = False Then
                            l.Add("O reagendamento deve ser feito dentro do ano letivo.")
                        End If
                    End If
                End If

            End If


            ' Reached with the reschedule messages plus any period or year messages. The distance
            ' and week checks return earlier when they fail.
            Return l

        End Function

        ''' <summary>
        ''' Compares full date-times with a strict less-than, so an equal instant passes.
        ''' </summary>
        Private Function VerificaSeEDataAnterior(dataOrigem As Date, dataDestino As Date, accao As String, tipo As String) As List(Of String)
            If dataDestino < dataOrigem Then
                Return {MsgRecusaPedidoDataAnterior.FormatWith(accao, tipo)}.ToList
            End If
            Return New List(Of String)
        End Function

        ''' <summary>
        ''' With "1500", a start of Monday 10:00 and an end of Tuesday 09:00: Monday 10:00 plus 25 h
        ''' is Tuesday 11:00, which is later than 09:00. The refusal then reads 1 days 1 hours 0
        ''' minutes. Non-numeric text skips the check.
        ''' </summary>
        Private Function VerificaAntecedencia(antecedencia As String, dataInial As Date, dataFinal As Date, accao As String, tipo As String) As List(Of String)
            Dim antecedenciaMinutos As Integer
            If Integer.TryParse(antecedencia.Trim, antecedenciaMinutos) = False Then
                Return New List(Of String)
            End If

            ' Exactly meeting the lead time passes, because only a strictly later required time
            ' refuses.
            If dataInial.AddMinutes(antecedenciaMinutos) > dataFinal Then
                Dim t = TimeSpan.FromMinutes(antecedenciaMinutos)
                Return {MsgRecusaAntecedencia.FormatWith(accao, tipo, t.Days, t.Hours, t.Minutes)}.ToList
            End If
            Return New List(Of String)
        End Function

        ''' <summary>
        ''' Whether the date is a holiday is decided entirely by UtilService.DiaFeriado.
        ''' </summary>
        Private Function VerificaSeEFeriado(data As Date) As List(Of String)
            Dim usv = New TalroZo.GLOBAL_.UtilService()
            If usv.DiaFeriado(data) Then
                Return {MsgFeriado}.ToList
            End If
            Return New List(Of String)
        End Function

        ''' <summary>
        ''' Blocks when PedirAulasExtra reports an existing request by this teacher for the date. It
        ''' shares its message with the reschedule check below.
        ''' </summary>
        Private Function VerificaSeTemPedidosAulasPendentes(idProfessor As Integer, dataAula As Date) As List(Of String)
            If PedirAulasExtra.JaExistePedidoDoProfessorParaAData(idProfessor, dataAula) Then
                Return {MsgTemPedidosPendentes}.ToList
            End If
            Return New List(Of String)
        End Function

        ''' <summary>
        ''' Same as above, but asks PedirReagendamentoAula about reschedule requests for the
        ''' destination date.
        ''' </summary>
        Private Function VerificaSeTemReagendamentosPendentes(idProfessor As Integer, dataDestino As Date) As List(Of String)
            If PedirReagendamentoAula.JaExistePedidoDoProfessorParaAData(idProfessor, dataDestino) Then
                Return {MsgTemPedidosPendentes}.ToList
            End If
            Return New List(Of String)
        End Function

    End Class

End Class
End Namespace
