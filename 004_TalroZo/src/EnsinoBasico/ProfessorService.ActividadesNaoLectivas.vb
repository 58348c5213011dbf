' Reads and writes data for teachers' non-teaching activities: who is enrolled, whether the
' activity is open, and the activity summaries with their attendance, absences and sequence
' numbers. The enrolled-student readers return comma-separated id strings.
' GravaSumarioActividadeNaoLectiva saves one summary with its number reset to 0, then rewrites its
' unnumbered reason, absences and attendance. GravaNumeracaoSumariosActividadesNaoLectivas must
' then be run over a date range to give the numbered summaries 1..n. The check and min/max queries
' find a teacher-activity's summaries either by their direct link column or, for unlinked rows, by
' matching activity, class and origin application.
Imports ProfessorProxy = MilaLia.E360WsProxy.Proxy.MilaLia.E360WsProxies.InovarE360WsProxy_Professor
Imports DTODadosProfessorPrimarioPedagogico = MilaLia.E360WsProxy.Proxy.MilaLia.E360WsProxies.InovarE360WsProxy_Professor.DTO.DTODadosProfessorPrimarioPedagogico
Imports MilaLia
Imports MilaLia.Utilizadores
Imports MilaLia.Auxilio

Imports Denit = MilaLia.Core.Shared.RefMotivosDeniedAccess
Imports TipoEscola = MilaLia.Core.Shared.TipoEscola
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports DAL = InovarDal.DALENSINOBASICO

Namespace EnsinoBasico

    Partial Public Class ProfessorService

#Region "Constroi lista de serviço de professor para a pag recolha sumário"
        ''' <summary>
        ''' Builds a ", "-separated list of distinct student ids enrolled in class idTurma, taking
        ''' them from the local database or from a web service depending on aplicacaoOrigem. Any
        ''' other origin value returns an empty string.
        ''' </summary>
        Public Function GetAlunosInscritosNaAtividadeDeTurma(idTurma As Integer, aplicacaoOrigem As Core.Shared.AppItem, data As Date) As String
            Dim lstAlunosInscritos As String = ""

            If aplicacaoOrigem = Core.Shared.AppItem.Inovar Then
                Dim util As New GLOBAL_.UtilService()
                ' A student comes through the chain enrolment, enrolment line, shift offer and
                ' curricular offer of the class. The student is kept if the enrolment situation is
                ' one of the "enrolled" situations from GetSituacoesMatriculado, or if its
                ' situation date is on or after data. The bracketed expression keeps the OR from
                ' overriding the class filter.
                Dim dtAlun As DataTable = DAL.DB.Select(DAL.Matricula.Columns.Fk_Aluno).From(DAL.Matricula.Schema).InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).Where(DAL.OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma).AndExpression(DAL.Matricula.Columns.Fk_SituacaoDaMatricula).In(util.GetSituacoesMatriculado()).Or(DAL.Matricula.Columns.DataSituacaoDaMatricula).IsGreaterThanOrEqualTo(data.To_ddmmyyyy_ZeroPadded()).CloseExpression().ExecuteDataSet().Tables(0)
                ' A student with several enrolment lines in the class appears once because of
                ' Distinct on the student column.
                lstAlunosInscritos = String.Join(", ", dtAlun.Distinct(DAL.Matricula.Columns.Fk_Aluno))

            ElseIf aplicacaoOrigem = Core.Shared.AppItem.Profissional Then
                Dim proxyTurma As New BriteRix.DAL.TurmaWebService()
                Dim lAlun As List(Of BriteRix.DALDTOs.DTOAlunoTurma_InovarAlunos) = proxyTurma.GetListaAlunosTurma_InovarAlunos(idTurma)
                Dim listaAlunos As New List(Of Integer)
                For Each matClasse In lAlun

                    ' Students with an empty situation or situation "X" are always kept. Any other
                    ' situation keeps the student only if its situation date parses and falls on
                    ' or after data. For example, with data = 10 March, a situation dated 9 March
                    ' is skipped and one dated 10 March is kept.
                    If Not String.IsNullOrEmpty(matClasse._SituacaoMatricula) AndAlso matClasse._SituacaoMatricula.ToUpper() <> "X" Then
                        Dim dtSituacao = matClasse._DataSituacaoMatricula.ToDate()
                        If dtSituacao Is Nothing OrElse dtSituacao.Value.Date < data.Date Then Continue For
                    End If

                    ' The web service can return a student more than once, so duplicates are
                    ' dropped while the first-seen order is kept.
                    If listaAlunos.Contains(matClasse._FKAluno) Then Continue For
                    listaAlunos.Add(matClasse._FKAluno)
                Next
                lstAlunosInscritos = String.Join(", ", listaAlunos)
            End If

            Return lstAlunosInscritos
        End Function

        ''' <summary>
        ''' Returns the enrolled students stored on one teacher-activity row, turning its "; "
        ''' separators into ", ". If the row id is 0, it falls back to the lookup by activity,
        ''' teacher and year.
        ''' </summary>
        Public Function GetAlunosInscritosNaAtividade(idAtividadeProfessor As Integer, idAtiv As Integer, idProf As Integer, anoLetivo As Integer) As String
            If idAtividadeProfessor = 0 Then
                Return GetAlunosInscritosNaAtividade(idAtiv, idProf, anoLetivo)
            End If

            Dim dt As DataTable = DAL.DB.Select(DAL.ProfessorActividadesNaoLectiva.Columns.AlunosInscritos).From(DAL.ProfessorActividadesNaoLectiva.Schema).Where(DAL.ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva).IsEqualTo(idAtividadeProfessor).ExecuteDataSet.Tables(0)

            ' No row gives an empty string. An empty stored value also ends up as "", because
            ' splitting it yields a single empty element.
            If dt.Rows.Count = 0 Then Return ""

            ' For example, "12; 45; 78" becomes "12, 45, 78". Values stored with any other
            ' separator are returned unchanged as one element.
            Dim s = Split(dt.FirstCell(""), "; ")
            Return String.Join(", ", s)
        End Function

        ''' <summary>
        ''' Looks up the enrolled students of the teacher's row for this activity and school year
        ''' that is not bound to a class (Fk_Turma = 0). If several rows match, only the first cell
        ''' is used.
        ''' </summary>
        Public Function GetAlunosInscritosNaAtividade(idAtiv As Integer, idProf As Integer, anoLetivo As Integer) As String

            Dim dt As DataTable = DAL.DB.Select(DAL.ProfessorActividadesNaoLectiva.Columns.AlunosInscritos).From(DAL.ProfessorActividadesNaoLectiva.Schema).Where(DAL.ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(idAtiv).And(DAL.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(idProf).And(DAL.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(DAL.ProfessorActividadesNaoLectiva.Columns.Fk_Turma).IsEqualTo(0).ExecuteDataSet.Tables(0)

            If dt.Rows.Count = 0 Then Return ""

            Dim s = Split(dt.FirstCell(""), "; ")
            Return String.Join(", ", s)

        End Function

        ''' <summary>
        ''' Tells whether the teacher's activity is marked open for the year. This query does not
        ''' filter by class, so with several matching rows the value comes from the first returned
        ''' row.
        ''' </summary>
        Public Function GetAlunosSeAtividadeAberta(idAtiv As Integer, idProf As Integer, anoLetivo As Integer) As Boolean
            Dim dt As DataTable = DAL.DB.Select(DAL.ProfessorActividadesNaoLectiva.Columns.AtividadeAberta).From(DAL.ProfessorActividadesNaoLectiva.Schema).Where(DAL.ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(idAtiv).And(DAL.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(idProf).And(DAL.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet.Tables(0)
            ' A missing row, or a missing value through the FirstCell default, is treated as not
            ' open.
            If dt.Rows.Count = 0 Then Return False
            Return dt.FirstCell(False)
        End Function
        ''' <summary>
        ''' Replaces the attendance of one summary. It deletes the existing attendance rows for that
        ''' summary, activity, time slot and summary date, then inserts one row per student in
        ''' lAlunos.
        ''' </summary>
        Public Sub GravaSumarioActividadeNaoLectivaPresencas(pkSumario As Integer, horainicio As String, horatermo As String, user As String, ip As String, fkActividadeNaoLectiva As Integer, lAlunos As List(Of Integer))
            Dim log As New LogService(user, ip)
            ' The summary is loaded only to take its DataSumario, so it must already be saved
            ' before this is called. The date of the new rows then matches the date used by the
            ' delete.
            Dim uso As New DAL.SumariosActividadesNaoLectiva(pkSumario)

            'apagar
            DAL.DB.Delete().From(DAL.SumariosActividadesNaoLectivasPresenca.Schema).Where(DAL.SumariosActividadesNaoLectivasPresenca.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(fkActividadeNaoLectiva).And(DAL.SumariosActividadesNaoLectivasPresenca.Columns.HoraInicio).IsEqualTo(horainicio).And(DAL.SumariosActividadesNaoLectivasPresenca.Columns.HoraTermo).IsEqualTo(horatermo).And(DAL.SumariosActividadesNaoLectivasPresenca.Columns.Data).IsEqualTo(uso.DataSumario).And(DAL.SumariosActividadesNaoLectivasPresenca.Columns.Fk_SumarioActividadeNaoLectiva).IsEqualTo(pkSumario).Execute()

            ' An empty list just clears the attendance. A student listed twice gets two rows.
            For Each idAluno As Integer In lAlunos
                Dim presenca As New DAL.SumariosActividadesNaoLectivasPresenca
                presenca.Data = uso.DataSumario
                presenca.Fk_ActividadeNaoLectiva = fkActividadeNaoLectiva
                presenca.Fk_Aluno = idAluno
                presenca.Fk_SumarioActividadeNaoLectiva = pkSumario
                presenca.HoraInicio = horainicio
                presenca.HoraTermo = horatermo
                presenca.Save(UtilService.BuildBySubSonic(user, ip, 50))
            Next
        End Sub
        ''' <summary>
        ''' Saves a summary, either new or loaded by pkSumario, together with its unnumbered-reason
        ''' row, its absences (when gravaFaltas is set) and its attendance. The summary is saved
        ''' first so that a new one has its primary key before the dependent rows reference it.
        ''' </summary>
        Public Sub GravaSumarioActividadeNaoLectiva(pkSumario As Integer, dataSumario As Date, sumario As String, horainicio As String, horatermo As String, user As String, ip As String, fkActividadeNaoLectiva As Integer, fkProfessor As Integer, fkTurma As Integer, dFaltas As Dictionary(Of Integer, List(Of Integer)), atividadeAberta As Boolean, lPresencas As List(Of Integer), fkProfessorActividadeNaoLectiva As Integer, aplicacaoOrigem As Core.Shared.AppItem, gravaFaltas As Boolean, alunosInscritos As IEnumerable(Of Integer), idMotivo As Integer, semNumeracao As Boolean, numCanceladoAdmin As Boolean)
            Dim log As New LogService(user, ip)
            Dim uso As New DAL.SumariosActividadesNaoLectiva(pkSumario)
            ' An existing summary keeps the teacher-activity link it already stores. The
            ' fkProfessorActividadeNaoLectiva argument is used only for new summaries, or for ones
            ' without a stored link.
            Dim fkProfActividadeNaoLectiva As Integer = If(Not uso.IsNew AndAlso uso.Fk_ProfessorActividadeNaoLectiva_NewHasValue = True, uso.Fk_ProfessorActividadeNaoLectiva_New, fkProfessorActividadeNaoLectiva)
            ' Called before any field is overwritten, so the log receives the record exactly as
            ' loaded.
            log.SetLog(Of DAL.SumariosActividadesNaoLectiva)("6181CA7D-07FE-423D-A404-E40CEDCD2F61", uso)
            uso.DataSumario = dataSumario.Date
            ' The number is reset on every save. Real sequence numbers come only from
            ' GravaNumeracaoSumariosActividadesNaoLectivas, which renumbers the summaries of a
            ' period.
            uso.NumeroSumario = 0
            uso.DescricaoSumario = sumario
            uso.DataGravacao = Now
            uso.HoraInicio = horainicio
            uso.HoraTermo = horatermo
            uso.Fk_ActividadeNaoLectiva = fkActividadeNaoLectiva
            uso.Fk_Professor = fkProfessor
            uso.Fk_Turma = fkTurma
            ' The enrolled students are stored as a ", "-separated list of ids. An empty sequence
            ' gives an empty string.
            uso.AlunosInscritos = String.Join(", ", alunosInscritos)
            uso.Fk_ProfessorActividadeNaoLectiva_New = fkProfActividadeNaoLectiva
            uso.AplicacaoOrigem = aplicacaoOrigem
            uso.SemNumeracao = semNumeracao
            uso.NumeracaoCanceladaPelaGestao = numCanceladoAdmin
            uso.Save(UtilService.BuildBySubSonic(user, ip, 50))

            ' An unnumbered summary records its reason only when idMotivo is positive, and
            ' otherwise leaves any existing reason row as it is. A numbered summary has all its
            ' reason rows removed.
            If semNumeracao Then
                If idMotivo > 0 Then

                    ' The reason row is loaded by summary key, so saving updates the summary's
                    ' existing reason instead of adding a second one.
                    Dim motivo As New DAL.SumarioActNaoLetivaMotivoNaoNumerado(DAL.SumarioActNaoLetivaMotivoNaoNumerado.Columns.Fk_Sumario, uso.Pk_SumarioActividadeNaoLectiva)
                    motivo.Fk_Sumario = uso.Pk_SumarioActividadeNaoLectiva
                    motivo.Fk_Motivo = idMotivo
                    motivo.Save(user)
                End If
            Else
                DAL.SumarioActNaoLetivaMotivoNaoNumerado.Delete(DAL.SumarioActNaoLetivaMotivoNaoNumerado.Columns.Fk_Sumario, uso.Pk_SumarioActividadeNaoLectiva)
            End If

            If gravaFaltas Then
                ' This call passes the fkProfessorActividadeNaoLectiva argument, not the link
                ' resolved above.
                GravarFaltasSumarioAtividade(dataSumario, horainicio, horatermo, fkActividadeNaoLectiva, fkProfessorActividadeNaoLectiva, uso.Pk_SumarioActividadeNaoLectiva, dFaltas, "ProfessorService_GravaSumarioActividadeNaoLectiva", user, ip)
            End If
            ' The attendance uses the key read back after the save, so it also works when
            ' pkSumario identified a new summary.
            GravaSumarioActividadeNaoLectivaPresencas(uso.Pk_SumarioActividadeNaoLectiva, horainicio, horatermo, user, ip, fkActividadeNaoLectiva, lPresencas)


        End Sub

        ''' <summary>
        ''' Convenience overload that always saves absences and uses the student ids in dFaltas'
        ''' keys as the enrolled list. dFaltas therefore must not be Nothing.
        ''' </summary>
        Public Sub GravaSumarioActividadeNaoLectiva(pkSumario As Integer, dataSumario As Date, sumario As String, horainicio As String, horatermo As String, user As String, ip As String, fkActividadeNaoLectiva As Integer, fkProfessor As Integer, fkTurma As Integer, dFaltas As Dictionary(Of Integer, List(Of Integer)), atividadeAberta As Boolean, lPresencas As List(Of Integer), fkProfessorActividadeNaoLectiva As Integer, aplicacaoOrigem As Core.Shared.AppItem, idMotivo As Integer, semNumeracao As Boolean, numCanceladoAdmin As Boolean)
            GravaSumarioActividadeNaoLectiva(pkSumario, dataSumario, sumario, horainicio, horatermo, user, ip, fkActividadeNaoLectiva, fkProfessor, fkTurma, dFaltas, atividadeAberta, lPresencas, fkProfessorActividadeNaoLectiva, aplicacaoOrigem, True, dFaltas.Select(Function(x) x.Key), idMotivo, semNumeracao, numCanceladoAdmin)
        End Sub

        ''' <summary>
        ''' Renumbers the summaries of one activity, teacher and class between two dates, inclusive
        ''' of both ends. Numbers start at 1 and follow the date, then the start time.
        ''' </summary>
        Public Sub GravaNumeracaoSumariosActividadesNaoLectivas(dataInicio As Date, dataFim As Date, user As String, ip As String, fkActividadeNaoLectiva As Integer, fkProfessor As Integer, fkTurma As Integer, fkProfessorActividadeNaoLectiva As Integer)

            Dim sql As String = DAL.DB.Select(DAL.SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva).From(DAL.SumariosActividadesNaoLectiva.Schema).BuildSqlStatement()
            ' Summaries marked as unnumbered, or whose numbering was cancelled by management, are
            ' left out and keep their current number. So are summaries linked to a different
            ' teacher-activity; those with no link (NULL or 0) are included.
            sql &= $" WHERE {DAL.SumariosActividadesNaoLectiva.Columns.DataSumario} BETWEEN @dataInicio AND @dataFim " &
                    $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva} =@fkActividadeNaoLectiva " &
                    $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_Professor} =@fkProfessor " &
                    $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_Turma} =@fkTurma " &
                    $" AND ISNULL({DAL.SumariosActividadesNaoLectiva.Columns.SemNumeracao}, 0) = 0 " &
                    $" AND ISNULL({DAL.SumariosActividadesNaoLectiva.Columns.NumeracaoCanceladaPelaGestao}, 0) = 0 " &
                    $" AND ({DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} IS NULL " &
                    $" OR {DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} = 0 " &
                    $" OR {DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} =@fkProfessorActividadeNaoLectiva )" &
                    $" ORDER BY {DAL.SumariosActividadesNaoLectiva.Columns.DataSumario}, {DAL.SumariosActividadesNaoLectiva.Columns.HoraInicio}"

            ' Q takes its first parameter on its own and the rest as an array. All values are
            ' bound as parameters, and the dates are truncated to their day.
            Dim lIdSumarios As List(Of Integer) = Q(Core.Shared.BdItem.Inovar, sql, Parameter("dataInicio", dataInicio.Date), {
                                                                Parameter("dataFim", dataFim.Date),
                                                                Parameter("fkActividadeNaoLectiva", fkActividadeNaoLectiva),
                                                                Parameter("fkProfessor", fkProfessor),
                                                                Parameter("fkTurma", fkTurma),
                                                                Parameter("fkProfessorActividadeNaoLectiva", fkProfessorActividadeNaoLectiva)}).ColumnAsList(Of Integer)

            ' Each summary is reloaded by id and gets its position plus one. For example,
            ' summaries on 1 Oct at 09:00, 1 Oct at 14:00 and 3 Oct become 1, 2 and 3. All of them
            ' are then saved in one batch.
            Dim collection As New DAL.SumariosActividadesNaoLectivaCollection
            For u = 0 To lIdSumarios.Count - 1
                Dim item As New DAL.SumariosActividadesNaoLectiva(lIdSumarios(u))
                item.NumeroSumario = u + 1
                collection.Add(item)
            Next
            collection.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        ''' <summary>
        ''' Writes the deletion to the log first, then deletes the summary row by key.
        ''' </summary>
        Public Sub ApagarSumarioActividadeNaoLectiva(pkSumario As Integer, user As String, ip As String)
            Dim log As New LogService(user, ip)

            log.SumarioCargoApagado(pkSumario)

            DAL.SumariosActividadesNaoLectiva.Delete(pkSumario)
        End Sub
        ''' <summary>
        ''' Tells whether the teacher-activity row has any summary dated within the given period.
        ''' Directly linked summaries are checked first. If there are none, the check falls back to
        ''' unlinked summaries of the same activity and class.
        ''' </summary>
        Public Function VerificaTemSumariosActividadeNaoLectivaProfessor(pkProfessorActividadeNaoLectiva As Integer, inicio1p As Date, termo3p As Date) As Boolean

            ' The teacher, activity, class and origin application used as filters all come from
            ' this loaded row.
            Dim dPAN As New DAL.ProfessorActividadesNaoLectiva(pkProfessorActividadeNaoLectiva)
            Dim sql As String

            sql = DAL.DB.Select(DAL.SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva).From(DAL.SumariosActividadesNaoLectiva.Schema).BuildSqlStatement()
            sql &= $" WHERE {New GLOBAL_.UtilService().SQLIsBetweenParam(DAL.SumariosActividadesNaoLectiva.Columns.DataSumario, "inicio1p", "termo3p")}" &
                    $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_Professor} = @Fk_Professor {Environment.NewLine}"
            Dim lParmBase As List(Of SqlClient.SqlParameter) = {Parameter("Fk_Professor", dPAN.Fk_Professor),
                    Parameter("inicio1p", inicio1p.Date),
                    Parameter("termo3p", termo3p.Date)}.ToList

            ' First pass: summaries of the teacher whose link column equals this teacher-activity
            ' key.
            Dim sqlPNAN = $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} = @pkProfessorActividadeNaoLectiva "
            Dim dt = Q(Core.Shared.BdItem.Inovar, sql & sqlPNAN, Parameter("pkProfessorActividadeNaoLectiva", pkProfessorActividadeNaoLectiva), lParmBase.ToArray)
            If dt.Rows.Count > 0 Then Return True

            ' Second pass for summaries without a link (NULL or 0). It matches on the same
            ' activity and class, and on the same origin application only when the row has one.
            Dim sqlPAN As String = $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva} = @Fk_ActividadeNaoLectiva " &
                    $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_Turma} = @Fk_Turma " &
                    $" AND ISNULL({DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New}, 0) = 0"

            If dPAN.AplicacaoOrigemHasValue Then
                sqlPAN &= $" AND {DAL.SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem} = @AplicacaoOrigem "
                lParmBase.Add(Parameter("AplicacaoOrigem", dPAN.AplicacaoOrigem))
            End If
            ' Adding to lParmBase here does not affect the first query, which has already run.
            lParmBase.Add(Parameter("Fk_ActividadeNaoLectiva", dPAN.Fk_ActividadeNaoLectiva))

            dt = Q(Core.Shared.BdItem.Inovar, sql & sqlPAN, Parameter("Fk_Turma", dPAN.Fk_Turma), lParmBase.ToArray)
            Return dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' Returns a two-element sequence holding the earliest and the latest summary date of the
        ''' teacher-activity within the period. A summary counts when it is directly linked to this
        ''' key, or when its link is NULL and its activity, class and origin match.
        ''' </summary>
        Public Function GetMinMaxDatasSumariosActividadeNaoLectivaProfessor(pkProfessorActividadeNaoLectiva As Integer, inicio1p As Date, termo3p As Date) As IEnumerable(Of Date?)
            Dim dPAN As New DAL.ProfessorActividadesNaoLectiva(pkProfessorActividadeNaoLectiva)
            Dim lParmBase As List(Of SqlClient.SqlParameter) = {Parameter("inicio1p", inicio1p.Date),
                Parameter("termo3p", termo3p.Date),
                Parameter("Fk_Professor", dPAN.Fk_Professor),
                Parameter("Fk_ActividadeNaoLectiva", dPAN.Fk_ActividadeNaoLectiva)
            }.ToList

            Dim sql As String = DAL.DB.Select("MIN(" & DAL.SumariosActividadesNaoLectiva.Columns.DataSumario & ") AS DataInicio",
                                         "MAX(" & DAL.SumariosActividadesNaoLectiva.Columns.DataSumario & ") AS DataTermo").From(DAL.SumariosActividadesNaoLectiva.Schema).BuildSqlStatement()
            sql &= $" WHERE {New GLOBAL_.UtilService().SQLIsBetweenParam(DAL.SumariosActividadesNaoLectiva.Columns.DataSumario, "inicio1p", "termo3p")}" &
                    $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_Professor} = @Fk_Professor "

            ' The class id is an integer from the loaded row and is written straight into the SQL
            ' text, unlike the other values, which are parameters.
            Dim sqlPAN As String = $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva} =@Fk_ActividadeNaoLectiva " &
                    $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_Turma} = {dPAN.Fk_Turma}"

            If dPAN.AplicacaoOrigemHasValue Then
                sqlPAN &= $" AND {DAL.SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem} =@AplicacaoOrigem "
                lParmBase.Add(Parameter("AplicacaoOrigem", dPAN.AplicacaoOrigem))
            End If

            Dim sqlPNAN = $" AND {DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} =@pkProfessorActividadeNaoLectiva "
            ' Combines both matching rules in one OR. A row whose link is 0 is not NULL, so it
            ' falls under the first branch and counts only when pkProfessorActividadeNaoLectiva is
            ' also 0.
            Dim sqlCruzadas As String = $" AND ({Environment.NewLine}" &
                                        String.Join(" OR " & Environment.NewLine, {
                                                         $"({DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} IS NOT NULL {sqlPNAN})",
                                                         $"({DAL.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} IS NULL {sqlPAN})"
                                         }) & ")"

            Dim dt As DataTable = Q(Core.Shared.BdItem.Inovar, sql & sqlCruzadas, Parameter("pkProfessorActividadeNaoLectiva", pkProfessorActividadeNaoLectiva), lParmBase.ToArray)
            If dt.Rows.Count = 0 Then Return {Nothing, Nothing}

            ' When nothing matches, MIN and MAX come back as NULL, and Try gives Nothing for both
            ' dates.
            Dim dataInicio = dt.Rows(0).Try(Of Date?)("DataInicio", Nothing)
            Dim dataFim = dt.Rows(0).Try(Of Date?)("DataTermo", Nothing)
            Return {dataInicio, dataFim}
        End Function

#End Region

    End Class

End Namespace
