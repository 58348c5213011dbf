' Builds a printable report of teacher absences recorded in a date range, with one page per day,
' exported as bytes in the requested content type. Listar loads the absences, groups them by
' calendar day, and asks DaInfoHorario for one row per absence that has a teacher. DaInfoHorario
' sends each absence either to the professional-school path or to the basic-education path, based
' on the absence's application field. Both paths end in CriaLinha, which maps the gathered strings
' onto a report source row. Any column whose data cannot be resolved prints the "N/A" constant.
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Reporting
Imports System.Linq.Expressions
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico.Impressao
Imports TalroZo.EnsinoBasico.PresencasProfessor
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico.Impressao

    Public Class EB174
        Inherits GLOBAL_.Impressao.TelerikHelper

        ''' <summary>
        ''' Placeholder printed in every column that cannot be resolved, for example all school data
        ''' when the professional subsystem is absent.
        ''' </summary>
        Private Const __SEM_DADOS__ As String = "N/A"

        ''' <summary>
        ''' AnoCurricular123 and SumariosPorHoraInicioFim are only forwarded to lookups.
        ''' IDEscola_Profissional is used only on the professional path, as the school key for the
        ''' schedule search.
        ''' </summary>
        Public Function Listar(data As EB174.Input, AnoCurricular123 As Boolean, IDEscola_Profissional As Integer, SumariosPorHoraInicioFim As Boolean) As Byte()
            Dim oPresencaService As New PresencaService()
            Dim oFaltas As ProfessorFaltumCollection = oPresencaService.ListarFaltasNoIntervalo(data.Begin, data.Finish)
            Dim oReportBook As New Telerik.Reporting.ReportBook()

            ' Each distinct calendar date, newest first, becomes one page, so absences on three
            ' different days give three pages. An empty range gives a book with no pages.
            For Each dia As Date In From item In oFaltas Select x = item.Dia.Date Distinct Order By x Descending
                ' The page header receives the input Id and the day formatted by
                ' To_ddmmyyyy_ZeroPadded.
                Dim report As New Relatorios.Alunos.EB174(New Relatorios.Alunos.EB174.Construtor With {.IDRelatorio = data.Id, .Dia = Dates.To_ddmmyyyy_ZeroPadded(dia)})
                ' Both sides compare .Date, so differing time parts on Dia do not split a day.
                ' Rows run by start time descending, so later slots print first.
                For Each absence As ProfessorFaltum In (From absences As ProfessorFaltum In oFaltas Where absences.Dia.Date = dia.Date Order By absences.HoraInicio Descending)
                    ' Absences without a positive teacher key add no row, so a day can still
                    ' produce a page with no rows.
                    If absence.Fk_Professor <= 0 Then Continue For
                    report.AddSource(DaInfoHorario(absence, AnoCurricular123, IDEscola_Profissional, SumariosPorHoraInicioFim))
                Next
                ' Runs once all rows for the day have been added, before the page joins the book.
                report.Generate()
                oReportBook.AddPage(report)
            Next
            Return oReportBook.Export(data.ContentType)
        End Function

        Private Function DaInfoHorario(absence As ProfessorFaltum, AnoCurricular123 As Boolean, IDEscola_Profissional As Integer, SumariosPorHoraInicioFim As Boolean) As Relatorios.Alunos.EB174.Source
            ' Only an application value equal to the database value for AppItem.Profissional takes
            ' the professional path; any other value goes to the basic-education path.
            If absence.Aplicacao = PresencaService.AppItemToDBField(AppItem.Profissional) Then
                Return DaInfoHorarioProfissional(absence, AnoCurricular123, IDEscola_Profissional, SumariosPorHoraInicioFim)
            Else
                Return DaInfoHorarioAlunos(absence, AnoCurricular123)
            End If
        End Function

        Private Function DaInfoHorarioAlunos(absence As ProfessorFaltum, AnoCurricular123 As Boolean) As Relatorios.Alunos.EB174.Source
            Dim oHorariosService As New HorariosService
            Dim oTurmasService As New TurmaService
            Dim oUtilService As New TalroZo.GLOBAL_.UtilService
            ' Every key of the absence, including start and end times, is used to find the
            ' schedule entry. That entry's room, origin, support group, activity and shift drive
            ' the rest of the method.
            Dim idHorario As Integer = oHorariosService.GetScheduleKey(New HorariosService.ScheduleSomeAtonicData With {
                                                                       .Dia = absence.Dia,
                                                                       .FK_TipoDisciplina = absence.Fk_TipoDisciplina,
                                                                       .FK_Disciplina = absence.Fk_Disciplina,
                                                                       .FK_Turma = absence.Fk_Turma,
                                                                       .FK_Professor = absence.Fk_Professor,
                                                                       .FK_GrupoOpcaoDisciplinar = absence.Fk_GrupoOpcaoDisciplinar,
                                                                       .GrupoApoio = absence.GrupoApoio,
                                                                       .NumeroTurno = absence.NumeroTurno,
                                                                       .FK_ActividadeNaoLectiva = absence.Fk_ActividadeNaoLectiva,
                                                                       .HoraInicio = absence.HoraInicio,
                                                                       .HoraTermo = absence.HoraTermo
                                                                       })
            Dim oHorario As New Horario(idHorario)
            Dim sala As New Sala(oHorario.Fk_Sala)

            Dim oProfessor As New GalmelioDal.DALIDENT.Professor(absence.Fk_Professor)
            ' The hour column is the start and end values joined by " - ", in whatever textual
            ' form those values have.
            Dim hora As String = $"{absence.HoraInicio} - {absence.HoraTermo}"
            ' The absence creator is resolved to a user identifier, which is later shortened to
            ' first and last name for the staff column.
            Dim idUserS As String = UtilService.GetBySubSonicWithNoIP(absence.CreatedBy)
            Dim Turma As String
            Dim AnoExtenso As String
            Dim EscolaImpressao As String
            Dim disciplina As String
            ' When the schedule's origin value is 1, class, school, year and subject come from the
            ' BriteRix tables, or all four become N/A if the professional subsystem is missing.
            ' Any other origin reads the basic-education tables.
            If oHorario.AplicacaoOrigem = 1 Then
                If SubSistema.TemProfissional(False) = True Then
                    Dim turma_prof As New BriteRix.DAL.Turma(absence.Fk_Turma)
                    Dim escola_prof As New EscolasAgrupamento(turma_prof.Fk_EscolaAgrupamento)
                    Dim disciplina_prof As New BriteRix.DAL.Disciplina(absence.Fk_Disciplina)
                    disciplina = disciplina_prof.NomeExtenso
                    Turma = turma_prof.Designacao
                    EscolaImpressao = escola_prof.NomeEscola
                    AnoExtenso = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(turma_prof.Fk_Ano, AnoCurricular123)
                Else
                    disciplina = __SEM_DADOS__
                    Turma = __SEM_DADOS__
                    EscolaImpressao = __SEM_DADOS__
                    AnoExtenso = __SEM_DADOS__
                End If
            Else
                Dim turma_ensbas As New GalmelioDal.DALENSINOBASICO.Turma(absence.Fk_Turma)
                Dim escola_ensbasc As New EscolasAgrupamento(turma_ensbas.Fk_Escola)
                Dim ano_ensbasico As New NomeAnoEscolar(turma_ensbas.Fk_Ano)
                Dim disciplina_ensbasico As New GalmelioDal.DALENSINOBASICO.Disciplina(absence.Fk_Disciplina)
                disciplina = disciplina_ensbasico.NomeExtenso
                Turma = turma_ensbas.Designacao
                EscolaImpressao = escola_ensbasc.NomeEscola
                ' This branch uses the abbreviated year name, so AnoCurricular123 has no effect
                ' here.
                AnoExtenso = ano_ensbasico.NomeAbreviadoParaTurma
            End If

            ' Subject decoration precedence: a support group suffix comes first. Otherwise a
            ' non-teaching activity on the schedule replaces the subject. Otherwise the absence's
            ' own activity fills an empty subject. Otherwise the shift suffix rule applies.
            If oHorario.GrupoApoio <> "" Then
                ' For example, subject "X" with group "G1" becomes "X (G1)".
                disciplina = String.Format("{0} ({1})", disciplina, oHorario.GrupoApoio)
            Else
                If oHorario.Fk_ActividadeNaoLectiva <> 0 OrElse oHorario.Fk_ProfessorActividadeNaoLectiva <> 0 Then
                    Dim oActividade As ActividadesNaoLectiva
                    ' The direct activity key wins over the teacher-activity link, which is
                    ' followed to its activity key.
                    If oHorario.Fk_ActividadeNaoLectiva <> 0 Then
                        oActividade = New ActividadesNaoLectiva(oHorario.Fk_ActividadeNaoLectiva)
                    ElseIf oHorario.Fk_ProfessorActividadeNaoLectiva <> 0 Then
                        Dim oProfessorActividadesNaoLectiva As New ProfessorActividadesNaoLectiva(oHorario.Fk_ProfessorActividadeNaoLectiva)
                        oActividade = New ActividadesNaoLectiva(oProfessorActividadesNaoLectiva.Fk_ActividadeNaoLectiva)
                    Else
                        oActividade = New ActividadesNaoLectiva
                    End If
                    ' Activities flagged as open get " - Regime livre" appended.
                    disciplina = String.Format("{0}{1}", oActividade.Actividade, If(oHorario.AtividadeAberta = True, " - Regime livre", ""))
                Else
                    If disciplina = "" AndAlso absence.Fk_ActividadeNaoLectiva <> 0 Then
                        Dim oActividade As ActividadesNaoLectiva
                        If absence.Fk_ActividadeNaoLectiva <> 0 Then
                            oActividade = New ActividadesNaoLectiva(absence.Fk_ActividadeNaoLectiva)
                        Else
                            oActividade = New ActividadesNaoLectiva
                        End If
                        disciplina = oActividade.Actividade
                    Else
                        ' The suffix is left off only when the shift is 1 and the subject has at
                        ' most one shift for this class and option group. Shift 2 gives "X (T2)",
                        ' and shift 0 or below gives "X (TT)".
                        If oHorario.NumeroTurno = 1 AndAlso oTurmasService.ListarTurnosDaDisciplina(absence.Fk_Disciplina, absence.Fk_GrupoOpcaoDisciplinar, absence.Fk_Turma).Count <= 1 Then
                        Else
                            disciplina = String.Format("{0} (T{1})", disciplina, If(oHorario.NumeroTurno > 0, oHorario.NumeroTurno.ToString, "T"))
                        End If
                    End If
                End If
            End If
            ' The room column shows the abbreviation of the room linked to the resolved schedule
            ' entry.
            Return CriaLinha(AnoExtenso, Turma, disciplina, oProfessor.Nome, hora, sala.Abreviatura, EscolaImpressao, oUtilService.DaPrimeiroUltimoNome(idUserS))
        End Function

        Private Function DaInfoHorarioProfissional(absence As ProfessorFaltum, AnoCurricular123 As Boolean, FK_Escola As Integer, SumariosPorHoraInicioFim As Boolean) As Relatorios.Alunos.EB174.Source
            Dim oUtilService As New TalroZo.GLOBAL_.UtilService

            ' Without the professional subsystem, only teacher, hour and creator are known; every
            ' other column is N/A.
            If SubSistema.TemProfissional(False) = False Then
                ' Não tem profissional para dar info
                Dim oProfessor As New GalmelioDal.DALIDENT.Professor(absence.Fk_Professor)
                Dim idUserS As String = UtilService.GetBySubSonicWithNoIP(absence.CreatedBy)
                Dim hora As String = $"{absence.HoraInicio} - {absence.HoraTermo}"
                Return CriaLinha(__SEM_DADOS__, __SEM_DADOS__, __SEM_DADOS__, oProfessor.Nome, hora, __SEM_DADOS__, __SEM_DADOS__, oUtilService.DaPrimeiroUltimoNome(idUserS))
            Else
                Dim oTurmasService As New BriteRix.DAL.TurmaService
                Dim mProfessor As New GalmelioDal.DALIDENT.Professor(absence.Fk_Professor)
                Dim turma As New BriteRix.DAL.Turma(absence.Fk_Turma)
                ' The printed school comes from the class's Fk_EscolaAgrupamento, not from
                ' FK_Escola, which only feeds the schedule search.
                Dim Escola As New BriteRix.DAL.Escola(turma.Fk_EscolaAgrupamento)
                Dim disciplina As New BriteRix.DAL.Disciplina(absence.Fk_Disciplina)

                ' The school year is looked up with the absence day as both start and end of the
                ' interval.
                Dim iAnoLectivo As Integer = TalroZo.GLOBAL_.Profissional.ProfissionalAnoLectivoService.DaAnoLectivoEntreDatas(absence.Dia, absence.Dia)
                Dim pk_Horario As Integer = TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService.Get_PkHorario(FK_Escola, iAnoLectivo, absence.Dia, absence.HoraInicio, absence.HoraTermo, absence.Fk_Disciplina, absence.Fk_Professor, absence.Fk_Turma, absence.NumeroTurno)
                Dim hora As String = $"{absence.HoraInicio} - {absence.HoraTermo}"
                Dim idUserS As String = UtilService.GetBySubSonicWithNoIP(absence.CreatedBy)
                Dim disciplinaStr As String = disciplina.NomeExtenso
                Dim Numero_Sala As String
                ' A non-positive key means no schedule matched, so the room stays N/A and the
                ' subject gets no shift suffix.
                If pk_Horario > 0 Then
                    Dim horario As BriteRix.DAL.HorariosService.HorarioInovarAlunos = BriteRix.DAL.HorariosService.DaHorarioPeloPK(pk_Horario, SumariosPorHoraInicioFim)
                    Numero_Sala = horario.Sala
                    ' This rule differs from the basic-education path: shift 1 still gets "(T1)"
                    ' when the class's subject is reported to have shifts, and any other shift is
                    ' always suffixed.
                    If horario.NumeroTurno <> 1 OrElse oTurmasService.VerificaDisciplinaTemTurno(absence.Fk_Turma, absence.Fk_Disciplina) = True Then
                        disciplinaStr = String.Format("{0} (T{1})", disciplinaStr, If(horario.NumeroTurno > 0, horario.NumeroTurno.ToString, "T"))
                    End If
                Else
                    Numero_Sala = __SEM_DADOS__
                End If
                Return CriaLinha(BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(turma.Fk_Ano, AnoCurricular123), turma.Designacao, disciplinaStr, mProfessor.Nome, hora, Numero_Sala, Escola.NomeImpressao, oUtilService.DaPrimeiroUltimoNome(idUserS))
            End If

        End Function

        ''' <summary>
        ''' The parameters map positionally onto the report row; Sala fills PavSala and Funcionaro
        ''' fills Funcionario.
        ''' </summary>
        Private Function CriaLinha(Ano As String, Turma As String, Disciplina As String, Docente As String, Hora As String, Sala As String, Escola As String, Funcionaro As String) As Relatorios.Alunos.EB174.Source
            Return New Relatorios.Alunos.EB174.Source With {
                        .Ano = Ano,
                        .Turma = Turma,
                        .Disciplina = Disciplina,
                        .Docente = Docente,
                        .Hora = Hora,
                        .PavSala = Sala,
                        .Escola = Escola,
                        .Funcionario = Funcionaro
                    }
        End Function

        ''' <summary>
        ''' Id names the report, Begin and Finish bound the absence search, and ContentType chooses
        ''' the export format.
        ''' </summary>
        Public Class Input
            Public Property Id As String
            Public Property Begin As Date
            Public Property Finish As Date
            Public Property ContentType As DownloadContentType
        End Class

    End Class

End Namespace
