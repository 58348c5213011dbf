' Copies a class's weekly timetable cells into later dates of a range, either from schedule rows
' built in memory (CopiaHorarioParaFuturo) or from stored HorarioData records picked by key
' (GravarActividadesAtuaisDaTurmaParaOIntervaloEstipulado). Both paths clear the destination first
' where asked, walk the range day by day, skip non-teaching days, and rebuild a HorarioData per
' source cell for the matching weekday. They then save the copies and link professors to the new
' keys through a composite string key. Finally they hand ItemReplicacaoHoraExtra lists to the
' extra-hour routines. With alternating weeks, a flag flipped on each Sunday decides which weeks
' are written.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Data.DataRows
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports MilaLia.Utilizadores
Imports BriteRix
Imports BriteRix.DAL
Imports BriteRix.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.Profissional.AnoLectivo.TempoLectivo.Dias
Imports TalroZo.Pessoal.ImportacaoHorasExtraService


Namespace SemestresProfissional

    ''' <summary>
    ''' Stateless holder of shared routines; every call builds its own services and dictionaries, so
    ''' nothing is shared between calls.
    ''' </summary>
    Public Class HorarioService



        ''' <summary>
        '''     Propaga os horários que existirem na semana passada para as semanas seguintes, até à data fim (incluindo). A
        '''     propagação é feita de segunda a sábado. 
        ''' </summary>
        ''' <param name="listaOriginal">Lista com as horas que contêm o horário que se quer repetir</param>
        ''' <param name="DataInicio">Data de início (deve ser Segunda)</param>
        ''' <param name="DataFim">Data de fim. Na prática, só interessa até ao Sábado antes deste mesmo dia, mas até inclusivamente.</param>
        Public Shared Sub CopiaHorarioParaFuturo(listaOriginal As List(Of DTOHorarioSemanal), DataInicio As DateTime, DataFim As DateTime, AnoLetivo As Integer, semanasAlternadas As Boolean, IP As String, Utilizador As String,
                                                 UtilizadorLOG As String,
                                                 VerificarCronograma As Boolean,
                                                 Optional umDiaDaSemanaMatriz As DateTime = Nothing,
                                                 Optional copiarHorasExtra As Boolean = False,
                                                 Optional idEscola As Integer = 0)
            ' With no source rows there is no class key to read (First would throw), so nothing is
            ' deleted or copied.
            If listaOriginal.Count = 0 Then
                Return
            End If

            Dim servico As New HorariosService()
            Dim aUX As New UtilService()

            ' Composite cell key to the professor ids gathered for that destination cell before it
            ' has a database key.
            Dim mapeamentoWi As New Dictionary(Of String, List(Of Integer))
            ' Saved Pk_HorarioDatas to professor ids; filled only after SaveAll, then sent to
            ' GravaActualizacoesHorarioProfessores.
            Dim mapeamentoCriado As New Dictionary(Of Integer, List(Of Integer))
            ' Composite cell key to the original date whose extra hours should be replicated onto
            ' that copy; filled only when copiarHorasExtra is set and a reference day is given.
            Dim mapeamentoHorasExtra As New Dictionary(Of String, DateTime)
            ' Key fields in order: date, tempo, class, offering, shift, start time, end time. Two
            ' source details that give the same seven values collapse into one destination cell.
            Dim keyStr = "{0}#{1}#{2}#{3}#{4}#{5}#{6}"

            ' Every HorarioData queued for insert; saved in one batch so the keys can be read back
            ' afterwards.
            Dim copiados As New HorarioDataCollection()
            Dim pkTurma = listaOriginal.First().FK_Turma

            Dim cronogramas As New List(Of DTOCronogramaDisciplina)
            ' When checking the syllabus plan, offerings with no teaching periods left are loaded
            ' here and filtered out in the copy loop.
            If VerificarCronograma Then
                '###  MANDA PARA O SERVICES
                Dim SumariosUmaUnicaHora = False
                ' Configuration record 1 decides whether summaries use one start-end hour. The
                ' default stays False when the record is new or the field has no value.
                Dim objConfig = New BriteRix.DAL.Configuracao(1)
                If Not objConfig.IsNew Then
                    If objConfig.SumariosPorHoraInicioFimHasValue Then
                        SumariosUmaUnicaHora = objConfig.SumariosPorHoraInicioFim
                    End If
                End If

                Dim tempo As Double = 0

                Dim objAnoLectivo As New BriteRix.DAL.AnoLectivo(BriteRix.DAL.AnoLectivo.Columns.Ano, AnoLetivo)
                If Not objAnoLectivo.IsNew Then
                    If objAnoLectivo.NumMinutosTempoLetivoHasValue Then
                        ' Converts the lesson length to hours, e.g. 50 minutes gives 0.8333. Left
                        ' at 0 when the school year has no value.
                        tempo = (objAnoLectivo.NumMinutosTempoLetivo / 60)
                    End If
                End If

                ' Plan figures are computed for this class from DataInicio, formatted dd/mm/yyyy.
                cronogramas = New ModuloService().DaCronogramaDisciplinas(pkTurma, 1, AnoLetivo, tempo, To_ddmmyyyy_ZeroPadded(DataInicio), SumariosUmaUnicaHora, False)
            End If

            ' Existing destination records of the class are cleared first, so the copies replace
            ' rather than add to them.
            If semanasAlternadas Then
                servico.ApagaRegistosNoIntervaloSemanasAlternadas(DataInicio, DataFim, listaOriginal(0).FK_Turma, IP, Utilizador) 'ATENÇÃO: ISTO SÓ É APLICÁVEL A COISAS QUE NÃO SEJA HORAS EXTRAS
            Else
                servico.ApagaRegistosApartirDe(DataInicio, DataFim, listaOriginal(0).FK_Turma, IP, Utilizador)
            End If

            'Agora insere o novo
            Dim _serviceDia = New TalroZo.GLOBAL_.Profissional.AnoLectivo.TempoLectivo.Dias.Service(AnoLetivo, pkTurma)
            ' Toggled on every Sunday. It starts False, so the days before the first Sunday count
            ' as an off week.
            Dim semaforo As Boolean = False
            ' DateDiff gives the whole-day difference, so both ends are included. Monday to the
            ' following Saturday runs i = 0 to 5, six days.
            For i As Integer = 0 To DateDiff(DateInterval.Day, DataInicio, DataFim)
                Dim dataHorario As Date = DataInicio.AddDays(i).Date
                If dataHorario.DayOfWeek = DayOfWeek.Sunday Then
                    semaforo = Not semaforo
                End If
                ' Alternating trace: starting on a Monday, days 0 to 5 are skipped, day 6 (Sunday)
                ' flips the flag to True, and days 7 to 12 are copied. Day 13 flips it back, so
                ' every other week is written, beginning with the second.
                If semanasAlternadas AndAlso semaforo = False Then
                    Continue For
                End If

                ' Days the class's school-year calendar does not mark as teaching days get no
                ' records, even inside the range.
                If _serviceDia.ListarSeEDataLectiva(dataHorario) = False Then
                    Continue For
                End If

                For Each linha In listaOriginal
                    Dim horarioDetalhes As New List(Of DTOHorarioDatasDetalhes)
                    ' Each source row holds one column per weekday from Monday to Saturday. The
                    ' details of the column matching the current date are the cells to copy.
                    Select Case dataHorario.DayOfWeek
                        Case DayOfWeek.Monday
                            horarioDetalhes = linha.Segunda.DetalhesHorario
                        Case DayOfWeek.Tuesday
                            horarioDetalhes = linha.Terca.DetalhesHorario
                        Case DayOfWeek.Wednesday
                            horarioDetalhes = linha.Quarta.DetalhesHorario
                        Case DayOfWeek.Thursday
                            horarioDetalhes = linha.Quinta.DetalhesHorario
                        Case DayOfWeek.Friday
                            horarioDetalhes = linha.Sexta.DetalhesHorario
                        Case DayOfWeek.Saturday
                            horarioDetalhes = linha.Sabado.DetalhesHorario
                        ' No Sunday column exists, so a Sunday skips this row; this Continue For
                        ' goes to the next row, not the next day.
                        Case DayOfWeek.Sunday
                            Continue For
                    End Select

                    ' A row cell may hold several details (offering, shift, room, professors), and
                    ' each becomes its own destination record.
                    For Each d In horarioDetalhes
                        Dim pkOferta = d.FK_OfertaCurricular
                        If VerificarCronograma Then
                            ' Drops the offering once its plan shows zero periods left
                            ' (Tempos_Faltam = 0). Offerings absent from the plan are still
                            ' copied.
                            If cronogramas.Exists(Function(x) x.Tempos_Faltam = 0 AndAlso x.FK_OfertaCurricular = pkOferta) Then
                                Continue For
                            End If
                        End If

                        Dim h As New HorarioData()
                        h.Data = dataHorario
                        h.Fk_OfertaTurno = d.Fk_OfertaTurno
                        h.Fk_Sala = d.FK_Sala
                        h.Fk_Turma = linha.FK_Turma
                        h.TempoLectivo = linha.Tempo
                        h.Fk_OfertaCurricular = pkOferta
                        ' Blank times become "00:00", so the composite key and the saved record
                        ' always carry a time text.
                        h.HoraInicio = If(Not String.IsNullOrWhiteSpace(d.HoraInicio), d.HoraInicio, "00:00")
                        h.HoraTermo = If(Not String.IsNullOrWhiteSpace(d.HoraTermo), d.HoraTermo, "00:00")
                        ' Built from the same fields as the record, so it can be rebuilt after
                        ' SaveAll and still match.
                        Dim keyStrHoraIndividual = String.Format(keyStr, h.Data, h.TempoLectivo, h.Fk_Turma, h.Fk_OfertaCurricular, h.Fk_OfertaTurno, h.HoraInicio, h.HoraTermo)

                        ' The first detail for a key creates the record. Later details with the
                        ' same key only append their professors, so one record is saved per
                        ' distinct key.
                        If Not mapeamentoWi.ContainsKey(keyStrHoraIndividual) Then
                            mapeamentoWi(keyStrHoraIndividual) = d.FK_Professores 'a chave também é o id do horário da original, para podermos fazer uma ligação
                            ' An omitted optional DateTime equals Date.MinValue, so this test
                            ' detects whether a reference week was supplied. The original date
                            ' comes from GetNext on that reference day for the current weekday.
                            If copiarHorasExtra AndAlso umDiaDaSemanaMatriz <> Date.MinValue Then
                                mapeamentoHorasExtra(keyStrHoraIndividual) = umDiaDaSemanaMatriz.GetNext(dataHorario.DayOfWeek)
                            End If
                            copiados.Add(h)
                        Else
                            ' Professor lists are concatenated as they come, so a professor in two
                            ' merged details appears twice.
                            mapeamentoWi(keyStrHoraIndividual) = mapeamentoWi(keyStrHoraIndividual).Concat(d.FK_Professores).ToList()
                        End If
                    Next

                Next
            Next
            ' The save must happen before the next loop, which keys mapeamentoCriado by the
            ' Pk_HorarioDatas of the stored copies.
            copiados.SaveAll(UtilizadorLOG)

            'Agora cria e liga os professores
            For Each i In copiados
                'Sabemos qual é a lista que procuro
                Dim keyStrHoraIndividual = String.Format(keyStr, i.Data, i.TempoLectivo, i.Fk_Turma, i.Fk_OfertaCurricular, i.Fk_OfertaTurno, i.HoraInicio, i.HoraTermo)
                ' Each saved copy was added under a key already present in mapeamentoWi, so the
                ' empty-list branch only guards the lookup.
                If mapeamentoWi.ContainsKey(keyStrHoraIndividual) Then
                    mapeamentoCriado(i.Pk_HorarioDatas) = mapeamentoWi(keyStrHoraIndividual)
                Else
                    mapeamentoCriado(i.Pk_HorarioDatas) = New List(Of Integer)
                End If
            Next
            ' Professor links are written for the new keys in one call; an empty list gives a cell
            ' no professors.
            servico.GravaActualizacoesHorarioProfessores(mapeamentoCriado, UtilizadorLOG, False)

            'Gerir as horas extra
            If copiados.Count = 0 Then
                Return
            End If

            Dim mapPkOfertaToDisciplina = New Dictionary(Of Integer, Integer)
            If copiarHorasExtra Then
                ' Offering to discipline, found through distribution and matrix for the offerings
                ' copied. Without copiarHorasExtra the map stays empty and every item gets
                ' discipline 0.
                mapPkOfertaToDisciplina = DB.Select("DISTINCT " & OfertaCurricular.Columns.Pk_OfertaCurricular, MatrizCurricular.Columns.Fk_Disciplina).From(OfertaCurricular.Schema) _
                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                        .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).In(copiados.Distinct(HorarioData.Columns.Fk_OfertaCurricular)).ExecuteDataSet().Tables.Item(0) _
                                        .ToDictionary(Of Integer, Integer)(OfertaCurricular.Columns.Pk_OfertaCurricular, MatrizCurricular.Columns.Fk_Disciplina)
            End If

            ' One item per copied cell and professor. SemResp holds all of them; ComResp only
            ' those whose cell has an original date in mapeamentoHorasExtra.
            Dim itemsReplicadosSemResp As New List(Of ItemReplicacaoHoraExtra)
            Dim itemsReplicadosComResp As New List(Of ItemReplicacaoHoraExtra)
            For Each itemHorarioCopiado In copiados
                Dim keyStrHoraIndividual = String.Format(keyStr, itemHorarioCopiado.Data, itemHorarioCopiado.TempoLectivo, itemHorarioCopiado.Fk_Turma, itemHorarioCopiado.Fk_OfertaCurricular, itemHorarioCopiado.Fk_OfertaTurno, itemHorarioCopiado.HoraInicio, itemHorarioCopiado.HoraTermo)
                Dim temHoraExtra = mapeamentoHorasExtra.ContainsKey(keyStrHoraIndividual)
                ' Without an original date this is Nothing, that is Date.MinValue, for
                ' DataOriginal.
                Dim datInicialHorrasExtra = If(temHoraExtra, mapeamentoHorasExtra(keyStrHoraIndividual), Nothing)
                Dim PkDisciplinaHoraextra = If(mapPkOfertaToDisciplina.ContainsKey(itemHorarioCopiado.Fk_OfertaCurricular), mapPkOfertaToDisciplina(itemHorarioCopiado.Fk_OfertaCurricular), 0)
                Dim pksRespHorario = If(mapeamentoCriado.ContainsKey(itemHorarioCopiado.Pk_HorarioDatas), mapeamentoCriado(itemHorarioCopiado.Pk_HorarioDatas), New List(Of Integer))
                For Each pkResp In pksRespHorario
                    ' The original start time is the copy's own start time, since rows built in
                    ' memory carry no separate source time.
                    Dim x = New ItemReplicacaoHoraExtra() With {.IdProfessor = pkResp, .DataOriginal = datInicialHorrasExtra, .HoraInicioOriginal = itemHorarioCopiado.HoraInicio,
                                             .NovaData = itemHorarioCopiado.Data, .HoraInicioNova = itemHorarioCopiado.HoraInicio, .HoraTermoNova = itemHorarioCopiado.HoraTermo, .IdTurma = itemHorarioCopiado.Fk_Turma, .IdDisciplina = PkDisciplinaHoraextra}
                    itemsReplicadosSemResp.Add(x)
                    If temHoraExtra Then
                        itemsReplicadosComResp.Add(x)
                    End If
                Next
            Next
            ' When copying, only items with a known original date are replicated. Otherwise every
            ' item goes to RemoverHorasExtraDeDestino for the new cells.
            If copiarHorasExtra Then
                ReplicarHoraExtraSeAplicavel(itemsReplicadosComResp, idEscola, AppItem.Profissional, UtilizadorLOG, True)
            Else
                RemoverHorasExtraDeDestino(itemsReplicadosSemResp, idEscola, AppItem.Profissional, UtilizadorLOG)
            End If
        End Sub


        ''' <summary>
        ''' dada uma lista de ids de horários, grava a cópia dos mesmos para as semanas iniciadas 
        ''' nas segundas dentro do intervalo inicio -> termo
        ''' </summary>
        Public Shared Sub GravarActividadesAtuaisDaTurmaParaOIntervaloEstipulado(pksHorario As IEnumerable(Of Integer), inicio As Date, termo As Date, pkTurma As Integer, semanasAlternadas As Boolean, substituirCelulasDestino As Boolean, anoLectivo As Integer, SumariosPorHoraInicioFim As Boolean, user As String, ip As String,
                                                                                 UtilizadorLOG As String,
                                                                                 Optional copiarHorasExtra As Boolean = False,
                                                                                 Optional idEscola As Integer = 0)
            ' Empty key list: nothing is loaded, deleted or copied.
            If pksHorario.Count = 0 Then Return

            Dim weekSource As HorarioDataCollection

            ' Source cells are loaded from the database; keys that no longer exist are simply
            ' absent from the result.
            weekSource = (New HorarioDataCollection()).Where(HorarioData.Columns.Pk_HorarioDatas, Comparison.In, pksHorario).Load
            If weekSource Is Nothing OrElse weekSource.Count = 0 Then
                Return
            End If

            Dim horarioService As New HorariosService()

            ' Professor ids per source cell, read before any deletion so destination clearing
            ' cannot affect them.
            Dim idsHorarioDatasProfessores = horarioService.GetFKsProfessoresDasCelulasHorario(weekSource.Select(Function(x) x.Pk_HorarioDatas).Distinct())

            ' Clearing is optional; without it, duplicates are avoided only by the existence check
            ' inside the copy routine.
            If substituirCelulasDestino Then
                ApagaRegistosEntreDatasDaTurmaQueCoincidemComOsTemposDosPks(inicio, termo, pkTurma, weekSource, semanasAlternadas, user, ip)
            End If
            ' The source cells' own weekdays decide where copies land, so inicio does not need to
            ' be a Monday for the weekday match.
            GravarCopiaDeHorariosDaSegundaFeiraAte(weekSource, inicio, termo, semanasAlternadas, anoLectivo, SumariosPorHoraInicioFim, idsHorarioDatasProfessores, user, ip, UtilizadorLOG, copiarHorasExtra, idEscola)
        End Sub

        ''' <summary>
        ''' Deletes class records in the range whose weekday and tempo match a source cell. A log
        ''' entry is written first, whether or not any row matches.
        ''' </summary>
        Private Shared Sub ApagaRegistosEntreDatasDaTurmaQueCoincidemComOsTemposDosPks(inicio As Date, termo As Date, pkTurma As Integer, horarios As HorarioDataCollection, semanasAlternadas As Boolean, user As String, ip As String)
            If horarios.Count = 0 Then Exit Sub
            Dim horarioService As New HorariosService()
            Dim logService As New LogService()

            If semanasAlternadas Then
                Call logService.SaveLog("APAGOU HORARIO EVENTOS ESPECIFICOS SEMANAS ALTERNADAS", ip, "Apagou PKTurma: " & pkTurma & " de " & inicio.ToShortDateString & " ate " & termo.ToShortDateString & "", "", Nothing, user, pkTurma)
            Else
                Call logService.SaveLog("APAGOU HORARIO EVENTOS ESPECIFICOS", ip, "Apagou PKTurma: " & pkTurma & " de " & inicio.ToShortDateString & " ate " & termo.ToShortDateString & "", "", Nothing, user, pkTurma)
            End If

            ' Example: sources on Monday tempo 1, Monday tempo 2 and Wednesday tempo 1 give tempos
            ' {Monday: [1, 2], Wednesday: [1]} and tempos_Distintos [1, 2].
            Dim tempos As New Dictionary(Of DayOfWeek, List(Of Integer))
            Dim tempos_Distintos As New List(Of Integer)
            For Each x As Tuple(Of DayOfWeek, Integer) In horarios.Select(Function(y) New Tuple(Of DayOfWeek, Integer)(y.Data.DayOfWeek, y.TempoLectivo))
                If tempos.ContainsKey(x.Item1) Then
                    tempos(x.Item1).AddWhenNotExists(x.Item2)
                Else
                    tempos.Add(x.Item1, New List(Of Integer)({x.Item2}))
                End If
                tempos_Distintos.AddWhenNotExists(x.Item2)
            Next
            Dim semaforo As Boolean = False
            Dim datasAApagar As New List(Of DateTime)
            ' Same inclusive day walk and Sunday flag as the copy routines, so alternating
            ' deletion hits the same weeks the copy will write.
            For i As Long = 0 To DateDiff(DateInterval.Day, inicio, termo)
                Dim data = inicio.AddDays(i)
                If data.DayOfWeek = DayOfWeek.Sunday Then
                    semaforo = Not semaforo
                End If
                ' Unlike the copy, this walk does not check teaching days, so candidate dates
                ' include every matching weekday.
                If semaforo = False AndAlso semanasAlternadas Then
                    Continue For
                End If

                ' Only weekdays that occur in the source can have dates to delete.
                If tempos.Keys.Any(Function(x) x = data.DayOfWeek) Then
                    datasAApagar.Add(data)
                End If
            Next

            Dim pksDestinoParaApagar As New List(Of Integer)
            ' Fetches class records on those dates with any source tempo. The query cannot pair
            ' weekday with tempo, so that check is done per row below.
            Dim sql = DB.Select(HorarioData.Columns.Pk_HorarioDatas, HorarioData.Columns.Data, HorarioData.Columns.TempoLectivo).From(HorarioData.Schema).BuildSqlStatement() & " WHERE " & HorarioData.Columns.Fk_Turma & " = @pkTurma  AND " & HorarioData.Columns.Data & " IN " & GLOBAL_.UtilService.BuildIN(datasAApagar) & " AND " & HorarioData.Columns.TempoLectivo & " IN " & GLOBAL_.UtilService.BuildIN(tempos_Distintos, "")
            Dim dt = Q(CommunityApp, sql, Parameter("pkTurma", pkTurma))
            For Each i As DataRow In dt.Rows
                Dim pkHorarioData = i.Try(Of Integer)(HorarioData.Columns.Pk_HorarioDatas, 0)
                Dim data = i.Try(Of Date)(HorarioData.Columns.Data, Date.MinValue)
                Dim tempo = i.Try(Of Integer)(HorarioData.Columns.TempoLectivo, 0)
                If Not pkHorarioData = 0 Then
                    ' In the example, a Wednesday tempo 2 row passes the SQL filter but is kept
                    ' here, because only tempo 1 is listed for Wednesday. Every returned date is
                    ' in datasAApagar, so its weekday is always a key.
                    If tempos(data.DayOfWeek).Contains(tempo) Then
                        pksDestinoParaApagar.AddWhenNotExists(pkHorarioData)
                    End If
                End If
            Next
            ' Deletes all matched keys in one call; AddWhenNotExists keeps the list free of
            ' repeats.
            horarioService.ApagaDoHorario(pksDestinoParaApagar, user, True)
        End Sub

        '''<summary>
        '''copia o horários provenientes da tabela horarioData, para a tabela HorarioData correspondentes aos próximos 
        '''da localização estipulada pelo utilizador;
        '''</summary>
        '''<param name="dataInicioCopia">Date de inicio para inserir o horários copiados</param>
        ''' <param name="dataTermoCopia">Date termo, até que data se irá copiar os horários</param>
        Private Shared Sub GravarCopiaDeHorariosDaSegundaFeiraAte(weekSource As HorarioDataCollection, dataInicioCopia As DateTime, dataTermoCopia As DateTime, semanasAlternadas As Boolean, anolectivo As Integer, SumariosPorHoraInicioFim As Boolean, idsHorarioDatasProfessores As Dictionary(Of Integer, List(Of Integer)), user As String, ip As String,
                                                      UtilizadorLOG As String, Optional copiarHorasExtra As Boolean = False,
                                                      Optional idEscola As Integer = 0)
            ' Nothing to copy, so professor links and extra hours are left untouched.
            If weekSource Is Nothing OrElse weekSource.Count = 0 Then
                Return
            End If

            Dim horarioService As New HorariosService()
            Dim mapeamentoWi As New Dictionary(Of String, List(Of Integer))
            Dim mapeamentoCriado As New Dictionary(Of Integer, List(Of Integer))
            Dim mapeamentoHorasExtra As New Dictionary(Of String, HorarioData)
            Dim semaforo = False
            Dim keyStr = "{0}#{1}#{2}#{3}#{4}#{5}#{6}"

            Dim tempoDoMapeamento = idsHorarioDatasProfessores
            ' Offering to discipline for the source offerings, needed by the existence check and
            ' for IdDisciplina.
            Dim mapPHP = DB.Select("DISTINCT " & OfertaCurricular.Columns.Pk_OfertaCurricular, MatrizCurricular.Columns.Fk_Disciplina).From(OfertaCurricular.Schema) _
                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                        .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).In(weekSource.Distinct(HorarioData.Columns.Fk_OfertaCurricular)).ExecuteDataSet().Tables.Item(0) _
                                        .ToDictionary(Of Integer, Integer)(OfertaCurricular.Columns.Pk_OfertaCurricular, MatrizCurricular.Columns.Fk_Disciplina)

            ' Shift key to shift number, passed to the existence check next to the shift key.
            Dim mapTO = DB.Select("DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno, OfertaTurno.Columns.Numero).From(OfertaTurno.Schema) _
                                        .Where(OfertaTurno.Columns.Pk_OfertaTurno).In(weekSource.Distinct(HorarioData.Columns.Fk_OfertaTurno)).ExecuteDataSet().Tables.Item(0) _
                                        .ToDictionary(Of Integer, Integer)(OfertaTurno.Columns.Pk_OfertaTurno, OfertaTurno.Columns.Numero)
            ' Cells with no shift carry key 0, which the query cannot return; this entry lets
            ' mapTO(0) resolve to 0.
            mapTO.Add(0, 0)

            ' The teaching-day calendar is built for the class of the first source cell, so all
            ' cells are treated as one class.
            Dim serviceDia = New TalroZo.GLOBAL_.Profissional.AnoLectivo.TempoLectivo.Dias.Service(anolectivo, weekSource.First.Fk_Turma)

            Dim copiados As New HorarioDataCollection()
            ' Counts days despite its name; same inclusive bound and Sunday flag as
            ' CopiaHorarioParaFuturo.
            For weeks As Long = 0 To DateDiff(DateInterval.Day, dataInicioCopia, dataTermoCopia)
                Dim date_ As Date = dataInicioCopia.AddDays(weeks).Date
                If date_.DayOfWeek = DayOfWeek.Sunday Then
                    semaforo = Not semaforo
                End If
                If semanasAlternadas AndAlso semaforo = False Then
                    Continue For
                End If

                If serviceDia.ListarSeEDataLectiva(date_) = False Then
                    Continue For
                End If

                ' Every source cell on the same weekday is copied to this date; a weekday with
                ' several source dates yields one copy per cell.
                For Each i As HorarioData In weekSource.Where(Function(x) x.Data.DayOfWeek = date_.DayOfWeek)
                    Dim h As New HorarioData()
                    h.Data = date_.Date
                    h.TempoLectivo = i.TempoLectivo
                    h.Fk_Turma = i.Fk_Turma
                    h.Fk_OfertaCurricular = i.Fk_OfertaCurricular
                    h.Fk_OfertaTurno = i.Fk_OfertaTurno
                    h.Fk_Sala = i.Fk_Sala
                    h.HoraInicio = If(Not String.IsNullOrWhiteSpace(i.HoraInicio), i.HoraInicio, "00:00")
                    h.HoraTermo = If(Not String.IsNullOrWhiteSpace(i.HoraTermo), i.HoraTermo, "00:00")
                    ' Zero key marks a new record, so SaveAll inserts rather than updating the
                    ' source.
                    h.Pk_HorarioDatas = 0

                    ' The existence check gets the destination date, tempo, class, discipline,
                    ' offering, shift key and number, summary mode and times.
                    Dim v_houveNovaCelula = horarioService.VerificaSeJaExisteNoHorario(h.Data, h.TempoLectivo, h.Fk_Turma, mapPHP(h.Fk_OfertaCurricular), h.Fk_OfertaCurricular, h.Fk_OfertaTurno, mapTO(h.Fk_OfertaTurno), SumariosPorHoraInicioFim, h.HoraInicio, h.HoraTermo)

                    ' A cell is queued only when the check's IsValid is False; otherwise it is
                    ' skipped without any error.
                    If Not v_houveNovaCelula.IsValid Then
                        ' Source cells with no entry in the professor map are never copied.
                        If tempoDoMapeamento.ContainsKey(i.Pk_HorarioDatas) Then
                            Dim keyStrHoraIndividual = String.Format(keyStr, h.Data, h.TempoLectivo, h.Fk_Turma, h.Fk_OfertaCurricular, h.Fk_OfertaTurno, h.HoraInicio, h.HoraTermo)
                            ' Same merge as in CopiaHorarioParaFuturo: first match creates the
                            ' record, later ones append professors.
                            If Not mapeamentoWi.ContainsKey(keyStrHoraIndividual) Then
                                mapeamentoWi(keyStrHoraIndividual) = tempoDoMapeamento.Item(i.Pk_HorarioDatas) 'a chave também é o id do horário da original, para podermos fazer uma ligação
                                If copiarHorasExtra Then
                                    mapeamentoHorasExtra(keyStrHoraIndividual) = i
                                End If
                                copiados.Add(h)
                            Else
                                ' Appended lists may repeat ids when two merged sources share a
                                ' professor.
                                mapeamentoWi(keyStrHoraIndividual) = mapeamentoWi(keyStrHoraIndividual).Concat(tempoDoMapeamento.Item(i.Pk_HorarioDatas)).ToList()
                            End If
                        End If
                    End If
                Next


            Next
            ' Saved before the linking loop, which reads the new Pk_HorarioDatas.
            copiados.SaveAll(UtilizadorLOG)

            'Agora cria e liga os professores
            For Each i In copiados
                'Sabemos qual é a lista que procuro
                Dim keyStrHoraIndividual = String.Format(keyStr, i.Data, i.TempoLectivo, i.Fk_Turma, i.Fk_OfertaCurricular, i.Fk_OfertaTurno, i.HoraInicio, i.HoraTermo)
                If mapeamentoWi.ContainsKey(keyStrHoraIndividual) Then
                    mapeamentoCriado(i.Pk_HorarioDatas) = mapeamentoWi(keyStrHoraIndividual)
                Else
                    mapeamentoCriado(i.Pk_HorarioDatas) = New List(Of Integer)
                End If
            Next
            ' Links are written even when copiarHorasExtra is off, so professors always follow the
            ' copy.
            horarioService.GravaActualizacoesHorarioProfessores(mapeamentoCriado, UtilizadorLOG, False)
            ' No removal branch here; without copiarHorasExtra the destination's extra hours are
            ' not touched.
            If copiarHorasExtra Then
                Dim itemsReplicados As New List(Of ItemReplicacaoHoraExtra)
                For Each itemHorarioCopiado In copiados
                    Dim keyStrHoraIndividual = String.Format(keyStr, itemHorarioCopiado.Data, itemHorarioCopiado.TempoLectivo, itemHorarioCopiado.Fk_Turma, itemHorarioCopiado.Fk_OfertaCurricular, itemHorarioCopiado.Fk_OfertaTurno, itemHorarioCopiado.HoraInicio, itemHorarioCopiado.HoraTermo)
                    ' Only cells whose first source was recorded get an item; merged sources after
                    ' the first give no original data.
                    If Not mapeamentoHorasExtra.ContainsKey(keyStrHoraIndividual) Then
                        Continue For
                    End If
                    Dim itemOrigem = mapeamentoHorasExtra(keyStrHoraIndividual)
                    Dim pksRespHorario = If(mapeamentoCriado.ContainsKey(itemHorarioCopiado.Pk_HorarioDatas), mapeamentoCriado(itemHorarioCopiado.Pk_HorarioDatas), New List(Of Integer))
                    Dim PkDisciplinaHoraextra = If(mapPHP.ContainsKey(itemHorarioCopiado.Fk_OfertaCurricular), mapPHP(itemHorarioCopiado.Fk_OfertaCurricular), 0)

                    For Each pkResp In pksRespHorario
                        ' Here the original date and start time come from the stored source cell,
                        ' unlike CopiaHorarioParaFuturo, which reuses the copy's start.
                        itemsReplicados.Add(New ItemReplicacaoHoraExtra() With {.IdProfessor = pkResp, .DataOriginal = itemOrigem.Data, .HoraInicioOriginal = itemOrigem.HoraInicio,
                                                 .NovaData = itemHorarioCopiado.Data, .HoraInicioNova = itemHorarioCopiado.HoraInicio, .HoraTermoNova = itemHorarioCopiado.HoraTermo, .IdTurma = itemHorarioCopiado.Fk_Turma, .IdDisciplina = PkDisciplinaHoraextra})
                    Next
                Next
                ' Called even with an empty list; the last argument is False here, where
                ' CopiaHorarioParaFuturo passes True.
                ReplicarHoraExtraSeAplicavel(itemsReplicados, idEscola, AppItem.Profissional, UtilizadorLOG, False)
            End If
        End Sub
    End Class


End Namespace
