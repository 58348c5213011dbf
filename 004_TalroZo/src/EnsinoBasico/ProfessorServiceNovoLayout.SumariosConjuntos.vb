' Reads lesson summaries of one class (turma) and discipline from the database and turns them into
' DTOSumarios with per-period running numbers and module numbering. DaSumariosAulasConjuntas and
' DaSumariosAulasNaoConjuntas each query the summary table and take starting numbers from
' DaNumeroInicialSumarios and period data from UtilService.HashOfertaTurno. Both then walk the
' rows in date and start-time order, so numbers rise with time, and return the list newest first.
' DaSumariosTodosTurnosMaisConjuntos builds on DaSumariosAulasNaoConjuntas and puts the joint
' summaries in front of that list. SoSumariosVisiveisAoProfessor is a separate filter on a
' finished list.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.Vocacional
Imports System.Linq.Expressions
Imports System.Web.UI
Imports Faturacao
Imports InovarDal
Imports MilaLia.Auxilio
Imports MilaLia.Core
Imports MilaLia.E360WsProxy
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Shared.Settings
Imports MilaLia.Core.Web
Imports MilaLia.Notificacoes
Imports ServiceStack.Text
Imports MilaLia.Reporting
Imports MilaLia.Utilizadores
Imports SubSonic
Imports i9.Services.CredentialManager
Imports MilaLia.Core.Classes
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Partial Public Class ProfessorServiceNovoLayout


#Region "Sumarios"

        ''' <summary>
        ''' Nas turmas lecionadas por mais de um professor, o professor autor pode ver os sumarios introduzidos pelos outros professores, 
        ''' mas esses sumários são invisíveis. Este método retira esses sumários da lista
        ''' </summary>
        Friend Shared Function SoSumariosVisiveisAoProfessor(ByVal sumarios As List(Of DTOSumarios), ByVal pkProfessorQueVe As Integer) As List(Of DTOSumarios)

            ' A non-positive professor key or an empty list returns the same list object
            ' unfiltered, with no database call.
            If pkProfessorQueVe <= 0 OrElse sumarios.Any() = False Then Return sumarios

            ' Maps each summary key to the professor of its timetable assignment. A key that the
            ' join does not return gets no entry, and the filter below then drops it unless its
            ' state is DADOS_GPS.
            Dim _hashProf As New Dictionary(Of Integer, Integer)

            ' obtém da BD quais é que são os visiveis
            Dim ut As New GLOBAL_.UtilService

            ' The distinct summary keys go to GetSplittedList with 2000, and each list it yields
            ' becomes one IN query, which keeps any single IN clause from growing with the whole
            ' input.
            For Each lista In ut.GetSplittedList(sumarios.Select(Function(x) x.PK_ProfessorSumario).Distinct(), 2000)

                ' The owning professor comes from the joined M_AlunosDisciplinaProfessor row,
                ' found through FK_HorarioAlunosDisciplinaProfessor, not from a professor column
                ' on the summary itself.
                Dim tbProfs = MilaLia.Core.SQL.Q(2, "SELECT s.PK_ProfessorSumario, g.FK_Professor FROM P_ProfessorSumario s INNER JOIN M_AlunosDisciplinaProfessor g ON g.PK_AlunosDisciplinaProfessor = s.FK_HorarioAlunosDisciplinaProfessor WHERE s.PK_ProfessorSumario IN " & GLOBAL_.UtilService.BuildIN(lista))

                For Each rowDec As DataRow In tbProfs.Rows

                    ' Assigning by key means that if a summary key came back more than once, the
                    ' last row read wins. A missing column value becomes 0, which no positive
                    ' viewer key can match.
                    _hashProf(Extensions.Data.DataRows.Try(rowDec, "PK_ProfessorSumario", 0)) = Extensions.Data.DataRows.Try(rowDec, "FK_Professor", 0)

                Next

            Next

            ' deixa so ficar os sumarios do professor que ve e q sao desse professor
            Return sumarios.Where(Function(x) _
                                      (
                                [Enum].IsDefined(GetType(SumarioService.SUMARIOS_ESTADO), x.Estado) AndAlso
                                CType(x.Estado, SumarioService.SUMARIOS_ESTADO) = SumarioService.SUMARIOS_ESTADO.DADOS_GPS
                                ) _
                                OrElse
                                (
                                _hashProf.ContainsKey(x.PK_ProfessorSumario) AndAlso _hashProf(x.PK_ProfessorSumario) = pkProfessorQueVe
                                )
        ).ToList()

        End Function

        ''' <summary>
        ''' With discipconjunta set, only summaries with a joint-lesson key are read, and only the
        ''' first row of each key is kept. Each kept row takes the current number of its period, and
        ''' only numbered rows advance that counter. The query binds its parameters by position:
        ''' start date, end date, then discipline.
        ''' </summary>
        Private Function DaSumariosAulasConjuntas(dataInicio As DateTime, dataTermo As DateTime, _
                                                  pksTurmas As List(Of Integer), pkDisciplina As Integer, pkProf As Integer, pksOfertaTurnos As List(Of Integer), _
                                                  discipconjunta As Boolean) As List(Of DTOSumarios)

            ' Collects the built DTOs in ascending date order; they are reversed to newest first
            ' only at the return.
            Dim sumariosJaOrganizados As New List(Of DTOSumarios)
            Dim cont As New SumarioService.Contagem
            Dim utils As New GLOBAL_.UtilService

            ' A list holding exactly one -1 means every period. The oferta-turno IN filter is then
            ' left out, and so is the pruning of periods further down.
            Dim todasOfertaTurno As Boolean = (pksOfertaTurnos.Count = 1 AndAlso pksOfertaTurnos(0) = -1)

            Dim sql As String = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement() &
                  " WHERE " & utils.SQLIsBetweenParam(DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, "@dataInicio", "@dataTermo") &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(pksTurmas) &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " = @pkDisciplina "

            ' The professor key is concatenated as an integer rather than bound; zero or less
            ' leaves the condition out.
            If pkProf > 0 Then
                sql &= " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor & " = " & pkProf
            End If

            If Not todasOfertaTurno Then
                sql &= " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(pksOfertaTurnos)
            End If

            ' The '' comparison also excludes NULLs under SQL comparison rules, so every row read
            ' in this mode has a non-empty joint-lesson key.
            If discipconjunta Then
                sql &= " AND " & DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas & " <> ''"
            End If

            ' Date, then start time, then period. This order sets the numbering sequence below,
            ' and it decides which row of a joint group is seen first and kept.
            sql &= " ORDER BY " & {DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio, DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno}.ToCsv()

            ' The three values are matched to @dataInicio, @dataTermo and @pkDisciplina in this
            ' order, so the order of the SQL text and of these arguments must stay aligned.
            Dim result As List(Of DALENSINOBASICO.ProfessorSumario) = New InlineQuery("SubSonicProviderEnsinoBasico").ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSumarioCollection)(sql, dataInicio.ToSqlDate, dataTermo.ToSqlDate, pkDisciplina).ToList


            ' caso interessante:
            ' um sumario eh dado em duas ou mais turmas e em um ou mais periodos, mas ha outros periodos onde é dado a uma das turmas mas nao a outra(s)
            ' Nesse caso, o sumario jah viu gravado em todas as turmas e periodos, devido a "operacao em grupo". mas o resultado SqlQUery só vai dar o que interessa
            ' Logo, nas outras turmas/periodos, se nao tiver sido dado, nao vai aparecer no resultado.
            ' Probelma: quando sao dados sumarios nas turmas e periodos (os quais pretendo), mas nao a outras turmas, o numero total de aulas
            ' do genreo diminui, e aí a contagem nao sai a certa.
            If discipconjunta AndAlso Not todasOfertaTurno Then


                ' nao interessam sumarios dados em turmas que nao sao do periodo procurado
                Dim sumahvid = result.Select(Function(x) x.SumarioAulasConjuntas)
                ' Only positive period keys count as valid. A -1 or 0 mixed into a longer list
                ' never keeps a row here.
                Dim pksOfertaTurnosValidos = pksOfertaTurnos.Where(Function(y) y > 0)

                ' Drops joint-lesson rows stored for periods outside the request, so those rows
                ' neither appear nor advance any period's counter.
                result.RemoveAll(Function(x) Not pksOfertaTurnosValidos.Contains(x.Fk_OfertaTurno))

            End If


            ' Period keys are taken only from the rows that remain, so the two lookups below have
            ' an entry for each period the loop will read.
            Dim todosPksOfertaTurnoMenosEstaTurma As IEnumerable(Of Integer) = result.Select(Function(x) x.Fk_OfertaTurno).Distinct()
            Dim hashNumeroInicialSumariosPorPeriodo As Dictionary(Of Integer, Integer) = DaNumeroInicialSumarios(todosPksOfertaTurnoMenosEstaTurma)
            Dim hashOfertasTurnoPorOfertaTurno = UtilService.HashOfertaTurno(todosPksOfertaTurnoMenosEstaTurma)
            ' Records each joint-lesson key already emitted. Rows without a joint key are added as
            ' empty strings, but the check only runs when discipconjunta is set.
            Dim listaSumAulasConjuntas As New List(Of String)

            For Each sum As DALENSINOBASICO.ProfessorSumario In result

                ' A missing joint-lesson key is treated as an empty string.
                Dim sumAulasConj = utils.TryGetValue(sum.SumarioAulasConjuntas, "")

                ' A skipped duplicate adds no DTO and consumes no number, so each joint lesson is
                ' numbered once, in its earliest period and time slot.
                If discipconjunta AndAlso listaSumAulasConjuntas.Contains(sumAulasConj) Then
                    ' ja foi adicionado
                    Continue For
                End If

                ' Missing hours become the literal texts shown to the user rather than empty
                ' values.
                Dim inicio As String = utils.TryGetValue(sum.HoraInicio, "Sem inicio")
                Dim termo As String = utils.TryGetValue(sum.HoraTermo, "Sem termo")
                ' The period's own number is passed to the module count, so module numbering is
                ' kept separately for each period of the school year.
                Dim numeracaoAnoLetivoTurno As Integer = hashOfertasTurnoPorOfertaTurno(sum.Fk_OfertaTurno).Numero
                ' One Contagem instance serves every row of this call.
                Dim numeracaoModulo = cont.Get(sum.Fk_MatrizModuloVocacional, sum.Fk_Turma, numeracaoAnoLetivoTurno)

                Dim oSumarioJaOrganizado = New DTOSumarios(sum.Pk_ProfessorSumario, sum.Fk_Professor, sum.DataSumario, _
                                                           sum.Fk_Turma, sum.Fk_Disciplina, _
                                                           utils.ReplaceBadChars(sum.DescricaoSumario), sum.DataGravacao, _
                                                           sum.Fk_OfertaTurno, sum.MateriaDaDisciplina, _
                                                           sum.Fk_ProfessorQueFoiSubstituido, sum.Fk_DisciplinaQueFoiSubstituida, sum.Fk_OfertaTurnoDiscSubstituida, _
                                                             sumAulasConj, _
                                                             inicio, termo, _
                                                             numeracaoAnoLetivoTurno, _
                                                             sum.Fk_MatrizModuloVocacional, _
                                                             numeracaoModulo.NumModulo, _
                                                             numeracaoModulo.NumSumarioModulo, _
                                                             numeracaoModulo.NumTemposModulo, _
                                                             sum.AulaComParteAssincrona)
                ' The DTO takes the counter value before any increment, so each summary shows the
                ' number it was given in time order.
                oSumarioJaOrganizado.NumeroSumario = hashNumeroInicialSumariosPorPeriodo(sum.Fk_OfertaTurno)
                oSumarioJaOrganizado.sumarioSemNumeracao = sum.SemNumeracao
                oSumarioJaOrganizado.sumarioSemNumeracaoPelaGestao = sum.NumeracaoCanceladaPelaGestao
                oSumarioJaOrganizado.DescricaoModulo = numeracaoModulo.DescricaoModulo
                oSumarioJaOrganizado.CodModulo = numeracaoModulo.CodModulo

                sumariosJaOrganizados.Add(oSumarioJaOrganizado)

                ' a partir dali seguem-se os sumarios seguintes
                If Not sum.SemNumeracao Then
                    ' Example: a period starting at 10 with rows A (numbered), B (SemNumeracao)
                    ' and C (numbered) gives A=10, B=11 and C=11. The unnumbered row shows the
                    ' value the next numbered row will take.
                    hashNumeroInicialSumariosPorPeriodo(sum.Fk_OfertaTurno) += 1
                End If

                listaSumAulasConjuntas.Add(sumAulasConj)
            Next

            ' OrderByDescending is a stable sort, so summaries on the same date keep their
            ' ascending start-time order within that date.
            Return sumariosJaOrganizados.OrderByDescending(Function(x) x.DataSumario).ToList()

        End Function

        ''' <summary>
        ''' Reads summaries for one class, one discipline and the given periods, and numbers them
        ''' per period in the same way as the joint method, without removing any joint-lesson
        ''' duplicates. The comtodosturnos argument is not read.
        ''' </summary>
        Friend Function DaSumariosAulasNaoConjuntas(dataInicio As DateTime, dataTermo As DateTime, pkTurma As Integer, pkOfertaTurno As List(Of Integer), pkDisciplina As Integer, pkProfessor As Integer, comtodosturnos As Boolean) As List(Of DTOSumarios)

            Dim sumariosJaOrganizados As New List(Of DTOSumarios)
            Dim utils As New GLOBAL_.UtilService
            Dim cont As New SumarioService.Contagem

            ' The date bounds are named without the @ prefix here, unlike the joint method; the
            ' names must match those given to SQL.Parameter below.
            Dim strSql As String = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement() &
                  " WHERE " & utils.SQLIsBetweenParam(DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, "dataInicio", "dataTermo") &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " = @pkTurma " &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " = @pkDisciplina " &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(pkOfertaTurno)

            ' The pkProfessor parameter is always bound; it only takes effect when this condition
            ' is appended.
            If pkProfessor > 0 Then
                strSql &= " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor & " = @pkProfessor "
            End If

            strSql &= " ORDER BY " & {DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio}.ToCsv()

            ' Dates are cut to the day with .Date, so both bounds carry no time of day.
            Dim result As DataTable = SQL.Q(2, strSql, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date) _
                                            , SQL.Parameter("pkTurma", pkTurma) _
                                            , SQL.Parameter("pkDisciplina", pkDisciplina) _
                                            , SQL.Parameter("pkProfessor", pkProfessor))

            ' The requested period keys are appended to those found in the rows, so each requested
            ' period gets a starting number even if it has no summary in the range.
            Dim todosPksOfertaTurnoMenosEstaTurma As IEnumerable(Of Integer) = Extensions.Data.DataTables.Distinct(result, DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno).Concat(pkOfertaTurno)
            Dim hashNumeroInicialSumariosPorPeriodo As Dictionary(Of Integer, Integer) = DaNumeroInicialSumarios(todosPksOfertaTurnoMenosEstaTurma)
            Dim hashOfertasTurnoPorOfertaTurno = UtilService.HashOfertaTurno(todosPksOfertaTurnoMenosEstaTurma)

            For Each sum As DataRow In result.Rows

                ' Empty or missing hours are replaced by the placeholder texts just below.
                Dim inicio As String = Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio)
                Dim termo As String = Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.HoraTermo)

                If inicio = "" Then
                    inicio = "Sem inicio"
                End If

                If termo = "" Then
                    termo = "Sem termo"
                End If

                ' Keys missing from a row default to 0.
                Dim pk As Integer = Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario, 0)
                Dim pkModulo = Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_MatrizModuloVocacional, 0)
                Dim pkOfertaTurnoDestaTurma As Integer = Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno, 0)
                ' The lookup needs an entry for every period key a row carries. The concatenation
                ' above guarantees this for the requested periods and for every period present in
                ' the result.
                Dim numeracaoAnoLetivoTurno As Integer = hashOfertasTurnoPorOfertaTurno(pkOfertaTurnoDestaTurma).Numero
                ' The class passed here is the requested pkTurma, since the query already
                ' restricts rows to that class.
                Dim numeracaoModulo = cont.Get(pkModulo, pkTurma, numeracaoAnoLetivoTurno)
                Dim semNumeracao As Boolean = Extensions.Data.DataRows.Try(Of Boolean)(sum, DALENSINOBASICO.ProfessorSumario.Columns.SemNumeracao, False)

                Dim oSumarioJaOrganizado = New DTOSumarios(pk,
                                                           Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor, 0),
                                                           CDate(sum.Item(DALENSINOBASICO.ProfessorSumario.Columns.DataSumario)),
                                                           Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma, 0),
                                                           Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina, 0),
                                                           utils.ReplaceBadChars(Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.DescricaoSumario)),
                                                           CDate(sum.Item(DALENSINOBASICO.ProfessorSumario.Columns.DataGravacao)),
                                                           fkOfertaTurno:=pkOfertaTurnoDestaTurma,
                                                           materiaDaDisciplina:=Extensions.Data.DataRows.Try(Of Boolean)(sum, DALENSINOBASICO.ProfessorSumario.Columns.MateriaDaDisciplina, False),
                                                           fkProfessorQueFoiSubstituido:=Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido, 0),
                                                           fkDisciplinaQueFoiSubstituida:=Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida, 0),
                                                           fkOfertaTurnoDiscSubstituida:=Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida, 0),
                                                             Extensions.Data.DataRows.Try(Of String)(sum, DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas, ""),
                                                             inicio, termo, _
                                                             numeracaoAnoLetivoTurno,
                                                             pkModulo,
                                                             numeracaoModulo.NumModulo,
                                                             numeracaoModulo.NumSumarioModulo,
                                                             numeracaoModulo.NumTemposModulo,
                                                             Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.AulaComParteAssincrona, 0))
                ' The same SemNumeracao column is read again here; semNumeracao above already
                ' holds it for the counter step.
                oSumarioJaOrganizado.sumarioSemNumeracao = Extensions.Data.DataRows.Try(Of Boolean)(sum, DALENSINOBASICO.ProfessorSumario.Columns.SemNumeracao, False)
                oSumarioJaOrganizado.sumarioSemNumeracaoPelaGestao = Extensions.Data.DataRows.Try(Of Boolean)(sum, DALENSINOBASICO.ProfessorSumario.Columns.NumeracaoCanceladaPelaGestao, False)
                ' Set before the check so that an unnumbered row still shows the counter's current
                ' value.
                oSumarioJaOrganizado.NumeroSumario = hashNumeroInicialSumariosPorPeriodo(pkOfertaTurnoDestaTurma)
                oSumarioJaOrganizado.CodModulo = numeracaoModulo.CodModulo
                oSumarioJaOrganizado.DescricaoModulo = numeracaoModulo.DescricaoModulo

                sumariosJaOrganizados.Add(oSumarioJaOrganizado)

                ' a partir dali seguem-se os sumarios seguintes
                If Not semNumeracao Then
                    ' Writes the same value again and then advances the counter, so the numbering
                    ' result matches the joint method's example.
                    oSumarioJaOrganizado.NumeroSumario = hashNumeroInicialSumariosPorPeriodo(pkOfertaTurnoDestaTurma)
                    hashNumeroInicialSumariosPorPeriodo(pkOfertaTurnoDestaTurma) += 1
                End If
            Next

            ' Returned newest first; ties on date keep their start-time order.
            Return sumariosJaOrganizados.OrderByDescending(Function(x) x.DataSumario).ToList()

        End Function

        ''' <remarks>
        ''' 2014/09/22
        ''' Aviso:
        ''' Nao devolve os inactivos
        ''' </remarks>
        Public Function DaSumariosTodosTurnosMaisConjuntos(dataInicio As DateTime, dataTermo As DateTime, pkTurma As Integer, pkProfessor As Integer, pkDisciplina As Integer) As List(Of DTOSumarios)

            ' Isto resolve o problema de turmas em que os periodos nao começam todos na mesma altura.
            ' Para garantir que todos os periodos da turma sejam mostrados, vamos começar a data de inicio pela data do ultimo dos sumarios

            Dim sumarios As List(Of DTOSumarios) = DaSumariosAulasNaoConjuntas(dataInicio, dataTermo, pkTurma, {0}.ToList(), pkDisciplina, pkProfessor, True)

            ' The base list comes from DaSumariosAulasNaoConjuntas with the single period key 0,
            ' so only rows stored with oferta turno 0 are read. The joint query below then starts
            ' from the newest date in that list, or from dataInicio when the list is empty.
            Dim dataUltimoSumario As Date = dataInicio
            ' Joint summaries continue the numbering after the highest number in the base list, or
            ' from 1 when that list is empty.
            Dim nsumarioUltimo As Integer = 0


            If sumarios.Count > 0 Then
                dataUltimoSumario = sumarios.Max(Function(x) x.DataSumario)
                ' Max is taken over NumeroSumario values, so an unnumbered row that repeats the
                ' next number still counts toward the highest.
                nsumarioUltimo = sumarios.Max(Function(x) x.NumeroSumario)
            End If

            ' download the conjuntos
            Dim utils As New GLOBAL_.UtilService
            Dim turmas As New TurmaServiceNovoLayout
            Dim cont As New Vocacional.SumarioService.Contagem
            ' Gives the required row count per joint-lesson key. A group is only taken when it was
            ' recorded as many times as the class has periods (turnos) for the discipline.
            Dim numeroTurnos As Integer = turmas.DaNumeroTurnos(pkTurma, pkDisciplina)

            ' prepara a query sql
            Dim strSql As String = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement() &
                  " WHERE " & DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & " IN " &
                    "(SELECT MAX(" & DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & ") PK FROM " & DALENSINOBASICO.Tables.ProfessorSumario &
                  " WHERE " & utils.SQLIsBetweenParam(DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, "dataUltimoSumario", "dataTermo") &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " = @pkTurma " &
                    If(pkProfessor = 0, "", (" AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor & " = @pkProfessor ")) &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " = @pkDisciplina " &
                  " AND " & DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas & " <> '' " &
                  "GROUP BY " & DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas &
                  " HAVING COUNT(" & DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas & ") = " & numeroTurnos & ")" &
                  " ORDER BY " & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & ", " & DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio

            ' faz match do conjunto com os q ja recuperei
            Using result As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter("dataUltimoSumario", dataUltimoSumario.Date),
                SQL.Parameter("dataTermo", dataTermo.Date),
                                              SQL.Parameter("pkTurma", pkTurma),
                                              SQL.Parameter("pkProfessor", pkProfessor),
                                                SQL.Parameter("pkDisciplina", pkDisciplina))

                ' Rows arrive in date and start-time order, and each gets the next number after
                ' the base list. Example: with nsumarioUltimo at 7, two rows get 8 and then 9.
                For Each sum As DataRow In result.Rows
                    ' Each row here adds one number, and rows read from the database never skip
                    ' one as unnumbered summaries do.
                    nsumarioUltimo += 1
                    Dim pkModulo As Integer = Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_MatrizModuloVocacional, 0)
                    ' The period number is given as 0, so module numbering for joint summaries is
                    ' not split by period.
                    Dim numeracaoModulo = cont.Get(pkModulo, pkTurma, 0)
                    ' Inserting at index 0 puts each later row before the earlier ones. The joint
                    ' summaries therefore end up newest first, ahead of the base list, which is
                    ' already newest first. Missing dates default to 1900-01-01, missing hours to
                    ' "00:00", and the period key is set to 0.
                    sumarios.Insert(0, New DTOSumarios(
                                                   Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario, 0),
                                                   Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor, 0),
                                                   Extensions.Data.DataRows.Try(Of Date)(sum, DALENSINOBASICO.ProfessorSumario.Columns.DataSumario, New Date(1900, 1, 1)),
                                                   pkTurma,
                                                   pkDisciplina,
                                                   Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.DescricaoSumario),
                                                   Extensions.Data.DataRows.Try(Of Date)(sum, DALENSINOBASICO.ProfessorSumario.Columns.DataGravacao, New Date(1900, 1, 1)),
                                                   0, materiaDaDisciplina:=Extensions.Data.DataRows.Try(Of Boolean)(sum, DALENSINOBASICO.ProfessorSumario.Columns.MateriaDaDisciplina, True),
                                                   fkProfessorQueFoiSubstituido:=Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido, 0),
                                                   fkDisciplinaQueFoiSubstituida:=Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida, 0),
                                                   fkOfertaTurnoDiscSubstituida:=Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida, 0),
                                                   sumarioAulasConjuntas:=Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas),
                                                   horaInicio:=Extensions.Data.DataRows.Try(Of String)(sum, DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio, "00:00"),
                                                   horaTermo:=Extensions.Data.DataRows.Try(Of String)(sum, DALENSINOBASICO.ProfessorSumario.Columns.HoraTermo, "00:00"),
                                                   0,
                                                   pkModulo,
                                                   numeracaoModulo.NumModulo,
                                                   numeracaoModulo.NumSumarioModulo,
                                                   numeracaoModulo.NumTemposModulo,
                                                   Extensions.Data.DataRows.Try(sum, DALENSINOBASICO.ProfessorSumario.Columns.AulaComParteAssincrona, 0)) With {.NumeroSumario = nsumarioUltimo})
                Next
            End Using

            ' The whole list is built by insertions at its front, and it is not sorted again
            ' before being returned.
            Return sumarios

        End Function

#End Region

    End Class

End Namespace
