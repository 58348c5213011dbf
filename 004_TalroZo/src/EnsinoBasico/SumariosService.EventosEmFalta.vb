Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports System.Data.SqlClient
Imports InovarDal.DALIDENT
Imports TalroZo.MOD_ALUNOS
Imports TalroZo.GLOBAL_.UtilService
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico
    Partial Public Class SumariosService

#Region "Monitorização"

        ''' <summary>
        ''' Obtém os número de momentos de sumário de um bloco a uma Disciplina, com MatrizModuloId e Designação (de um módulo) associado.
        ''' </summary>
        ''' <param name="turmaId">Identificador da Turma</param>
        ''' <param name="disciplinaId">Identificador da Disciplina</param>
        ''' <param name="grupoOpcaoDisciplinarId">Identificador do Grupo Opção Disciplinar</param>
        ''' <param name="turno">Turno</param>
        Public Function ListarMomentosSumarioADisciplina(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of MomentoSumarioEModulo)
            'Nota: SemNumeração = 0 ou SemNumeração IS NULL => Momento realizado (SemNumeração = 1 => Momento não foi realizado?)
            Using DtMomentos As DataTable = DALENSINOBASICO.DB.Select(
                    ProfessorSumario.DataSumarioColumn.QualifiedName & " Dia",
                    ProfessorSumario.HoraInicioColumn.QualifiedName & " HoraInicio",
                    ProfessorSumario.HoraTermoColumn.QualifiedName & " HoraTermo",
                    ProfessorSumario.Fk_MatrizModuloVocacionalColumn.QualifiedName & " MatrizModuloId" _
                ).From(ProfessorSumario.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(turmaId) _
                .And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(disciplinaId) _
                .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(grupoOpcaoDisciplinarId) _
                .And(OfertaTurno.Columns.Numero).IsEqualTo(turno) _
                .AndExpression(ProfessorSumario.Columns.SemNumeracao).IsNull().Or(ProfessorSumario.Columns.SemNumeracao).IsEqualTo(0).CloseExpression().ExecuteDataSet().Tables(0)
                ' ToTypedList relies on the aliases Dia, HoraInicio, HoraTermo and MatrizModuloId.
                ' The SemNumeracao test is wrapped in its own expression so that its OR does not
                ' bypass the class, subject, group and turno filters.
                Return DtMomentos.ToTypedList(Of MomentoSumarioEModulo)()
            End Using
        End Function

        ''' <summary>
        ''' Marked as an error, so any call fails to compile. The body only delegates to the
        ''' vocational service with the same arguments.
        ''' </summary>
        <Obsolete("Movido para EnsinoBasico.Vocacional.SumarioService.ListarContagemSumarios", True)>
        Public Function ListarContagemSumarios(matrizModuloId As Integer, turmaId As Integer, turno As Integer) As Integer
            Return New Vocacional.SumarioService().ListarContagemSumarios(matrizModuloId, turmaId, turno)
        End Function

        ''' <summary>
        ''' Marked as an error like the member above, and it also delegates unchanged.
        ''' </summary>
        <Obsolete("Movido para EnsinoBasico.Vocacional.SumarioService.ListarDTSumarios", True)>
        Public Function ListarDTSumarios(matrizModuloId As Integer, turmaId As Integer, turno As Integer) As DataTable
            Return New Vocacional.SumarioService().ListarDTSumarios(matrizModuloId, turmaId, turno)
        End Function

        ''' <summary>
        ''' Lista todos os eventos em falta (por não sumariação ou falta de assinaturas ou falta de elaboração das tarefas no caso
        ''' de Apoios)
        ''' </summary>
        ''' <param name="dataInicio">A data de início do intervalo em que se vai procurar eventos em falta</param>
        ''' <param name="dataTermo">A data de fim do intervalo em que se vai procurar eventos em falta</param>
        ''' <param name="anoLetivo">O ano letivo em que o processo deve decorrer.</param>
        ''' <param name="idProfessorOpcional">Se gerar para um único professor, este deve ser o identificador do mesmo. Se estiver com -1, inclui todos os professores.</param>
        ''' <param name="apenasLetivas">Quando assinalado, devolve apenas aulas em Falta</param>
        ''' <returns>Uma Lista com todos os eventos em Falta</returns>
        Public Function GetEventosEmFalta(ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, ByVal anoLetivo As Integer,
          ByVal idProfessorOpcional As Integer, Optional apenasLetivas As Boolean = False, Optional ByVal sumariosAntesDe As DateTime? = Nothing) As List(Of EventoEmFalta)

            ' Identificadores de Disciplinas utilizadas nestes horários.
            Dim disciplinasIDs As List(Of Integer)
            ' Identificadores de Turma utilizadas nestes horário.
            Dim turmasIDs As List(Of Integer)
            Dim nomeTurmas As Dictionary(Of Integer, Turma)
            Dim nomeDisciplinas As Dictionary(Of Integer, Disciplina)
            Dim nomeProfessores As Dictionary(Of Integer, Professor)
            Dim nomeEscola As Dictionary(Of Integer, EscolasAgrupamento)
            Dim nomeAno As Dictionary(Of Integer, NomeAnoEscolar)

            'Data para a qual vai ser realizada a consulta
            Dim dataTermoConsulta As Date


            ' Diferentes Lookups que vão ser necessários para validar os eventos obtidos:
            ' 1. Sumários: para saber qual o estado de sumariação de todas as aulas (dadas ou não). 
            Dim lookupSumarios As LookupSumarios
            ' 2. Distribuição: para saber que professores estão distribuidos a uma determinada Turma e Disciplinas
            Dim lookupDistribuicao As LookupDistribuicaoRegular
            ' 3. Faltas: Para saber se o professor faltou a um determinado evento.
            Dim lookupFaltas As LookupFaltasProfessor

            ' Holds class ids that are skipped in the loop, even when they have missing events.
            Dim turmasAExcluir As List(Of Integer)

            Dim res As List(Of EventoEmFalta)

            ' The query keeps only rows that have a class, no non-teaching activity, no support
            ' group and an origin of 2. A null origin counts as 0 and is dropped. The teacher
            ' filter is added only when idProfessorOpcional > 0, so both 0 and -1 select every
            ' teacher.
            Dim u As New TalroZo.GLOBAL_.UtilService

            ' The query filters on Dia alone. The loop also requires Dia plus HoraTermo to fall
            ' between dataInicio and dataTermo. So if dataTermo is day 10 at 12:00, a lesson on
            ' day 10 ending at 13:30 is still fetched but then skipped.
            dataTermoConsulta = dataTermo

            '' Obter todos os eventos do horário para o período indicado para o docente a que não foram associados um sumário.

            Dim qU = SQL.Q(CType(9, BdItem), DALIDENT.DB.Select(DALIDENT.Horario.Columns.Dia, DALIDENT.Horario.Columns.HoraInicio, DALIDENT.Horario.Columns.HoraTermo,
                            DALIDENT.Horario.Columns.Fk_Turma, DALIDENT.Horario.Columns.Fk_Disciplina, DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar,
                              DALIDENT.Horario.Columns.Fk_Professor, DALIDENT.Horario.Columns.NumeroTurno, DALIDENT.Horario.Columns.Fk_TipoDisciplina, DALIDENT.Horario.Columns.AplicacaoOrigem).From(DALIDENT.Horario.Schema).BuildSqlStatement() _
                              & " WHERE " & u.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermoMinima") _
            & " AND ISNULL(" & DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & ", 0) = 0" _
            & " AND ISNULL(" & DALIDENT.Horario.Columns.GrupoApoio & ", '') = ''" _
            & " AND ISNULL(" & DALIDENT.Horario.Columns.Fk_Turma & ", 0) > 0" _
            & " AND ISNULL(" & DALIDENT.Horario.Columns.AplicacaoOrigem & ", 0) = @app " & If(idProfessorOpcional > 0, " AND " & DALIDENT.Horario.Columns.Fk_Professor & " = @idProfessorOpcional ", ""),
                            SQL.Parameter("dataInicio", dataInicio), New SqlClient.SqlParameter() {SQL.Parameter("dataTermoMinima", dataTermoConsulta), SQL.Parameter("app", 2), SQL.Parameter("idProfessorOpcional", idProfessorOpcional)})


            ''' Preparar Lookups usados para validar o estado de cada evento
            ' Montar lista de turmas e disciplinas já planeadas.
            turmasIDs = (qU).Distinct(DALIDENT.Horario.Columns.Fk_Turma)
            ' These id lists only bound the summaries lookup. The name maps below are built from
            ' the same query.
            disciplinasIDs = (qU).Distinct(DALIDENT.Horario.Columns.Fk_Disciplina)

            ' Parsers para obter informação de descodificação.
            nomeDisciplinas = (qU).Distinct(DALIDENT.Horario.Columns.Fk_Disciplina).HashDisciplinas
            ' Names are keyed by the distinct ids in the schedule rows. An id with no record
            ' simply has no entry.
            nomeProfessores = (qU).Distinct(DALIDENT.Horario.Columns.Fk_Professor).DaIdentProfs()
            nomeTurmas = (qU).Distinct(DALIDENT.Horario.Columns.Fk_Turma).HashTurma()

            ' Years and schools come only from the classes that were found, so a class with no
            ' record also leaves its year and school unresolved.
            nomeAno = (nomeTurmas).Select(Function(x) x.Value.Fk_Ano).HashNomeAnoEscolar()

            nomeEscola = (nomeTurmas).Select(Function(x) x.Value.Fk_Escola).HashEscolaAgrupamento()

            ' Preencher Lookups:

            'Data limite para serem procurados os sumários
            Dim dataTermoAux As Date

            ' Summaries are searched only up to the day before sumariosAntesDe, and only when that
            ' is earlier than dataTermo. For example, sumariosAntesDe on day 10 at 14:30 gives day
            ' 9 at 00:00. Absences and schedule rows still use the full dataTermo.
            If sumariosAntesDe IsNot Nothing AndAlso sumariosAntesDe.Value.Date.AddDays(-1) < dataTermo Then
                dataTermoAux = sumariosAntesDe.Value.Date.AddDays(-1)
            Else
                dataTermoAux = dataTermo
            End If

            ' The lookup is bounded by the classes and subjects found in the schedule, so it holds
            ' no summaries for any other class or subject.
            lookupSumarios = LookupSumarios.InitRegular(dataInicio, dataTermoAux, turmasIDs, disciplinasIDs)

            ' Essencialmente, os distribuídos à turma/disciplina, etc.
            lookupDistribuicao = New LookupDistribuicaoRegular(anoLetivo, idProfessorOpcional)

            ' Para saber se o professor faltou a uma determinada aula.
            lookupFaltas = New LookupFaltasProfessor(dataInicio, dataTermo, 2, 0)

            ' A lista de Turmas excluídas.
            turmasAExcluir = (From t As Turma In nomeTurmas.Values Where t.Fk_Ano = 51 _
                                 Select t.Pk_Turma).ToList()

            ' Agora vamos percorrer um tabela temporária, que contém todos os eventos ocorridos dentro das mesmas.
            res = New List(Of EventoEmFalta)()

            For Each row As DataRow In qU.Rows
                ' A null Dia becomes 1900-01-01, which fails the range check below unless
                ' dataInicio is earlier than that.
                Dim dia As DateTime = row.Try(DALIDENT.Horario.Columns.Dia, New Date(1900, 1, 1))
                Dim horaInicio As String = row.Try(DALIDENT.Horario.Columns.HoraInicio)
                Dim horaTermo As String = row.Try(DALIDENT.Horario.Columns.HoraTermo)

                Dim turmaId As Integer = row.Try(DALIDENT.Horario.Columns.Fk_Turma, 0)
                Dim discip As Integer = row.Try(DALIDENT.Horario.Columns.Fk_Disciplina, 0)
                Dim grupoOpcaoId As Integer = row.Try(DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim professorId As Integer = row.Try(DALIDENT.Horario.Columns.Fk_Professor, 0)
                Dim turno As Integer = row.Try(DALIDENT.Horario.Columns.NumeroTurno, 0)
                Dim codigoTipoDisciplina As Integer = row.Try(DALIDENT.Horario.Columns.Fk_TipoDisciplina, 0)

                ' A null origin reads as 0.
                Dim appOrigem As Integer = row.Try(DALIDENT.Horario.Columns.AplicacaoOrigem, 0)

                'Se o evento tem AppOrigem = VOC, então não o contamos como evento em Falta
                If Not appOrigem = 8 Then
                    ' Exclusão. Caso o evento esteja afeto a uma turma que não interesse (ex. CEF, EFA), nao a
                    ' considerar.
                    If turmasAExcluir.Contains(turmaId) Then
                        ' Classes whose Fk_Ano is 51 are skipped before any lookup runs for them.
                        Continue For
                    End If

                    ' Para garantir que é uma tarefa que possa efetivamente estar em causa.
                    If professorId < 0 OrElse Not (dia.AddTime(horaTermo)).
                                       IsBetween(dataInicio, dataTermo) Then Continue For


                    ' O evento.
                    Dim evento As New EventoEmFalta()
                    ' At most one state is set per event, with absence checked first, then a
                    ' missing summary, then a missing signature. Events that reach none of these
                    ' are dropped.
                    Dim foiEncontrado As Boolean = False


                    ' O professor faltou?
                    Dim temFalta As Boolean = lookupFaltas.TemFalta(professorId, dia, horaInicio, horaTermo, turmaId, discip,
                                                     grupoOpcaoId, codigoTipoDisciplina, turno)

                    If (temFalta) Then
                        ' An absence takes precedence, so summaries are not checked for a lesson
                        ' the teacher missed.
                        evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.Falta
                        foiEncontrado = True
                    End If

                    If Not foiEncontrado Then
                        ' O sumário foi elaborado? 
                        Dim jaTemSumario As Boolean = lookupSumarios.TemSumario(dia, horaInicio, horaTermo, turmaId, discip, grupoOpcaoId,
                                                                   codigoTipoDisciplina, turno)

                        ' With no summary at all for the slot, the event is NaoElaborado and the
                        ' signature check below is skipped.
                        If Not jaTemSumario Then
                            evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                            foiEncontrado = True
                        End If

                        ' O sumário foi assinado?
                        If Not foiEncontrado AndAlso Not lookupSumarios.TemSumario(professorId, dia, horaInicio, horaTermo, turmaId, discip, grupoOpcaoId,
                                                                codigoTipoDisciplina, turno) Then
                            ' Reached only when the slot has a summary but the overload that also
                            ' takes professorId finds none.
                            evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoAssinado
                            foiEncontrado = True
                        End If
                    End If

                    ' Adicionar?
                    If (Not foiEncontrado) Then Continue For


                    ' Decodificar opcional
                    Dim turmaEvento As Turma = nomeTurmas.Try(turmaId, New Turma())
                    ' A missing class, year, school, subject or teacher falls back to an empty
                    ' object, so the event is still added with blank names rather than failing.
                    Dim anoEscolar As NomeAnoEscolar = nomeAno.Try(turmaEvento.Fk_Ano, New NomeAnoEscolar())
                    Dim escolaAgru As EscolasAgrupamento = nomeEscola.Try(turmaEvento.Fk_Escola, New EscolasAgrupamento())
                    Dim disciplinaEvento As Disciplina = nomeDisciplinas.Try(discip, New Disciplina())
                    Dim profEvento As Professor = nomeProfessores.Try(professorId, New Professor())
                    Dim profNome As String = profEvento.Nome

                    ' Professor não está distribuido. Isto, de acordo com o que foi definido em Julho de 2013. 
                    If Not lookupDistribuicao.TemDistribuicao(professorId, dia, turmaId, discip, grupoOpcaoId, codigoTipoDisciplina,
                                          turno) Then
                        ' The mark flags a teacher who is not distributed to this class and
                        ' subject on that day. The event is still reported.
                        profNome = profNome & " (*)"
                    End If

                    ' Agora, adicionar.
                    evento.Ano = anoEscolar.NomeAbreviadoParaTurma
                    evento.AnoId = turmaEvento.Fk_Ano
                    evento.Dia = dia
                    evento.Disciplina = disciplinaEvento.NomeExtenso
                    evento.DisciplinaId = discip

                    evento.Escola = escolaAgru.NomeEscola
                    evento.EscolaId = turmaEvento.Fk_Escola
                    evento.CodigoEscolaMISI = escolaAgru.CodigoEscolaMISI

                    ' Não sabemos ainda visto estar numa tabela temporária. 
                    evento.GrupoOpcaoId = grupoOpcaoId
                    evento.HoraInicio = horaInicio
                    evento.HoraTermo = horaTermo

                    evento.Professor = profNome
                    evento.ProfessorId = professorId
                    evento.ProfessorNIF = profEvento.NumeroContribuinte

                    evento.TipoDisciplinaId = codigoTipoDisciplina

                    evento.Turma = turmaEvento.Designacao
                    evento.TurmaId = turmaId
                    evento.Turno = turno

                    ' The matrix id comes from the distribution lookup for the class, subject,
                    ' option group and subject type, without the teacher.
                    evento.MatrizCurricularId = lookupDistribuicao.GetIdMatriz(turmaId, discip, grupoOpcaoId, codigoTipoDisciplina)

                    res.Add(evento)
                End If
            Next

            ' With apenasLetivas set, only the lesson events built above are returned.
            If Not apenasLetivas Then

                Dim eventosEmFaltaApoios = MonitorizacaoApoiosService.Get_EventoEmFaltaApoiosRegular(dataInicio, dataTermo, anoLetivo,
                False, False, idProfessorOpcional)

                Dim eventosEmFaltaActNL = MonitorizacaoAtividadeNaoLetivasService.Get_EventoEmFaltaActividadesNaoLectivasRegular(dataInicio,
                                                                                     dataTermo, False, anoLetivo, False, idProfessorOpcional)


                ' Professional supports and activities are added only when
                ' SubSistema.TemProfissional(False) is true. The regular ones are always added
                ' when apenasLetivas is off.
                If SubSistema.TemProfissional(False) Then
                    Dim eventosEmFaltaApoiosProf = MonitorizacaoApoiosService.Get_EventoEmFaltaApoiosProfissional(dataInicio, dataTermo, (anoLetivo), False, False, idProfessorOpcional)
                    Dim eventosEmFaltaActNLProf = MonitorizacaoAtividadeNaoLetivasService.Get_EventoEmFaltaActividadesNaoLectivasProfissional(dataInicio, dataTermo, (anoLetivo), False, False, idProfessorOpcional)
                    If eventosEmFaltaApoiosProf.Any Then res.AddRange(eventosEmFaltaApoiosProf)
                    If eventosEmFaltaActNLProf.Any Then res.AddRange(eventosEmFaltaActNLProf)
                End If

                If eventosEmFaltaApoios.Any Then res.AddRange(eventosEmFaltaApoios)
                If eventosEmFaltaActNL.Any Then res.AddRange(eventosEmFaltaActNL)

            End If


            ' Lesson events built here never set DataInicio, so they share its default value and
            ' those on one day are ordered by Disciplina.
            Return res.OrderBy(Function(x) x.Dia).ThenBy(Function(x) x.DataInicio).ThenBy(Function(x) x.Disciplina).ToList()

        End Function

#End Region

    End Class
End Namespace
