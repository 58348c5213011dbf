' Finds support-group timetable slots (Horario rows with a non-empty GrupoApoio) in a date range
' whose summary is missing or unsigned, or whose teacher was absent, with one function for basic
' education and one for professional education. Each function queries the slots first, then
' preloads summary and absence lookups and the discipline and teacher dictionaries, so the
' per-slot loop runs no further queries apart from the optional deadline checks. Each slot is
' classified in a fixed order: teacher absence, then no summary, then unsigned. A slot is kept
' only if it ends before dataTermoMinima, and it becomes an EventoEmFalta with the class and
' school fields left blank.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios
Imports InovarDal
Imports InovarDal.DALIDENT
Imports BriteRix
Namespace EnsinoBasico
Public Class MonitorizacaoApoiosService

#Region "EBasico"
    ''' <summary>
    ''' Returns missing-summary events for basic-education support slots between dataInicio and
    ''' dataTermoMinima. A pkProfessor of zero (the Integer value of Nothing) covers all teachers.
    ''' With valida_DiasMinutos_e_NovoLimite set, slots still inside their summary deadline or a
    ''' granted extension are left out.
    ''' </summary>
    Public Shared Function Get_EventoEmFaltaApoiosRegular(ByVal dataInicio As DateTime, ByVal dataTermoMinima As DateTime, ByVal AnoLetivo As Integer, ignorarRegistosComFaltaProfessor As Boolean, valida_DiasMinutos_e_NovoLimite As Boolean, Optional ByVal pkProfessor As Integer = Nothing) As List(Of SumariosService.EventoEmFalta)
        Dim _Util As New GLOBAL_.UtilService

        ' Slots are limited to the date range, to rows with a support group, and to the
        ' basic-education origin, whose enum value is written into the SQL as a number.
        Dim _sqlNS = InovarDal.DALIDENT.DB.Select().From(Horario.Schema).BuildSqlStatement() + " WHERE " +
                        _Util.SQLIsBetweenParam(Horario.Columns.Dia, "dataInicio", "dataTermoMinima") +
                        " AND ISNULL(" + Horario.Columns.GrupoApoio + ", '') <> '' AND " + Horario.Columns.AplicacaoOrigem + " = " & CInt(AppItem.Ensino_Basico)

        ' The teacher filter is added only for positive ids, but @pkProfessor is passed to the
        ' query every time, so the parameter list stays the same either way.
        If pkProfessor > 0 Then
            _sqlNS = _sqlNS + " AND " + Horario.Columns.Fk_Professor + " = @pkProfessor"
        End If

        Dim dataTable = SQL.Q(BdItem.i9_manager, _sqlNS, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermoMinima", dataTermoMinima), SQL.Parameter("pkProfessor", pkProfessor))

        '#### Sumários Apoios
        Dim _sqlSumarios As String = DALENSINOBASICO.DB.Select(CStr(0) + " TurmaId", "ISNULL(" + DALENSINOBASICO.SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & ", 0) DisciplinaId",
                                      "LEFT(CONVERT(VARCHAR, " + DALENSINOBASICO.SumarioApoioIndividual.DataSumarioColumn.QualifiedName & ", 112), 10) Dia",
                                      "ISNULL(" + DALENSINOBASICO.SumarioApoioIndividual.HoraInicioColumn.QualifiedName & ", '') HoraInicio",
                                      "ISNULL(" + DALENSINOBASICO.SumarioApoioIndividual.HoraTermoColumn.QualifiedName & ", '') HoraTermo",
                                      "ISNULL(" + DALENSINOBASICO.SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & ", 0) ProfessorId",
                                      "ISNULL(" + DALENSINOBASICO.SumarioApoioIndividual.GrupoColumn.QualifiedName & ", 0) GrupoApoio") _
                          .From(DALENSINOBASICO.SumarioApoioIndividual.Schema).BuildSqlStatement() + " WHERE " +
                          _Util.SQLIsBetweenParam(DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario, "dataInicio", "dataTermoMinima")

        If pkProfessor > 0 Then
            _sqlSumarios = _sqlSumarios + " AND " + DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor + " = @pkProfessor"
        End If

        Dim dataTableSumarios = SQL.Q(BdItem.i9_educativo, _sqlSumarios, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermoMinima", dataTermoMinima), SQL.Parameter("pkProfessor", pkProfessor))
        '#### Sumários Apoios - Fim

        Dim hashDisciplinasIdent = UtilService.HashDisciplinas(dataTable.Distinct(Horario.Columns.Fk_Disciplina))
        ' Both dictionaries are keyed by the distinct ids found in the slot rows, so every id read
        ' in the loop can be looked up; ids missing from the result get empty objects later.
        Dim hashProfessoresIdent = UtilService.DaIdentProfs(dataTable.Distinct(Horario.Columns.Fk_Professor))
        ' Both lookups take the same range and teacher as the slot query, so they cover every slot
        ' the loop will test.
        Dim lookupSumarios As LookupSumariosApoios = LookupSumariosApoios.InitRegular(dataInicio, dataTermoMinima, pkProfessor)
        Dim lookupFaltasProf As LookupFaltasProfessorApoios = New LookupFaltasProfessorApoios(dataInicio, dataTermoMinima, AppItem.Ensino_Basico, pkProfessor)

        Dim result As List(Of SumariosService.EventoEmFalta) = New List(Of SumariosService.EventoEmFalta)

        'novos limites para sumário
        Dim configuracao As New GalmelioDal.DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        For Each dr As DataRow In dataTable.Rows
            ' A missing day becomes 1 January 1900; such a slot ends long before dataTermoMinima
            ' and passes the historic check.
            Dim diaRef As DateTime = dr.Try(Horario.Columns.Dia, New DateTime(1900, 1, 1))
            Dim hi As String = dr.Try(Horario.Columns.HoraInicio)
            Dim ht As String = dr.Try(Horario.Columns.HoraTermo)
            Dim disciplinaId = dr.Try(Horario.Columns.Fk_Disciplina, 0)
            Dim professorId = dr.Try(Horario.Columns.Fk_Professor, 0)
            Dim grupoApoio = dr.Try(Horario.Columns.GrupoApoio)

            ' Only negative teacher ids are dropped; a zero id goes on and gets the empty
            ' Professor from the dictionary.
            If professorId < 0 Then
                Continue For
            End If

            ' The slot's start and end are built from the day's date and the time strings; they
            ' are needed only for the deadline checks below.
            Dim inicio = diaRef.Date.AddTime(hi)
            Dim termo = diaRef.Date.AddTime(ht)

            ' With validation on and both limits set to zero, the Else branch skips every slot, so
            ' the result is empty.
            If valida_DiasMinutos_e_NovoLimite Then
                If configuracao.NumeroMaximoMinutosParaFazerSumarioNaoLetivo <> 0 OrElse
                    configuracao.NumeroMaximoDiasParaFazerSumarioNaoLetivo <> 0 Then

                    ' Locals are passed instead of the parameters, so the later historic check
                    ' keeps the caller's dataTermoMinima whatever the call does with its
                    ' arguments.
                    Dim _data_inicio = dataInicio
                    Dim _data_termo = dataTermoMinima

                    Dim _horariosService = New HorariosService
                    _horariosService.UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(_data_inicio, _data_termo, inicio, AnoLetivo, 0, 0, configuracao.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, configuracao.NumeroMaximoDiasParaFazerSumarioNaoLetivo)

                    ' If the current time is still inside the computed window, the teacher may
                    ' still write the summary, so the slot is not reported.
                    If Date.Now.IsBetween(_data_inicio, _data_termo) Then
                        Continue For
                    End If

                    Dim listaLimites = New NovosLimitesParaSumarioService().GetLimitesDoProfessor(professorId, inicio, termo)

                    ' An extension counts only when discipline, ModalidadeEnsino 0, and the exact
                    ' start and end times all match this slot.
                    Dim limites As List(Of GalmelioDal.DALENSINOBASICO.NovosLimitesParaSumario) = listaLimites.Where(Function(x) x.Fk_Disciplina = disciplinaId AndAlso x.ModalidadeEnsino = 0 AndAlso x.Inicio = inicio AndAlso x.Termo = termo).ToList()

                    ' Only the first matching extension is checked; while its NovoLimite is now or
                    ' later, the slot is skipped.
                    If limites.Any() AndAlso limites.First().NovoLimite >= Date.Now Then
                        Continue For
                    End If
                Else
                    Continue For
                End If

            End If

            Dim evento As New SumariosService.EventoEmFalta
            Dim emFalta = False

            ' An absence is checked first and takes priority, so an absent teacher's slot is never
            ' reported as unwritten or unsigned.
            Dim temFalta = lookupFaltasProf.TemFalta(professorId, diaRef, hi, ht, grupoApoio)
            If temFalta Then
                ' When absences are ignored, the slot is dropped completely rather than checked
                ' for summaries.
                If ignorarRegistosComFaltaProfessor Then Continue For

                evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.Falta
                emFalta = True
            End If

            If Not emFalta Then
                ' The overload without a teacher asks whether any summary exists for this day,
                ' times, discipline and group; if none exists, the state is NaoElaborado.
                If Not lookupSumarios.TemSumario(diaRef, hi, ht, disciplinaId, grupoApoio) Then
                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                    emFalta = True
                End If

                ' Only when a summary exists does the teacher-specific overload run; failing only
                ' this check gives NaoAssinado.
                If Not emFalta AndAlso Not lookupSumarios.TemSumario(professorId, diaRef, hi, ht, disciplinaId, grupoApoio) Then
                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoAssinado
                    emFalta = True
                End If
            End If

            ' Slots that passed every check are not reported.
            If Not emFalta Then
                Continue For
            End If

            'verificar se é histórico (terminado)
            Dim dataHoraFimAula As DateTime = diaRef.AddTime(ht)
            Dim eHistorico As Boolean
            ' The comparison is strict: with dataTermoMinima at 10:00, a slot ending at 10:00 is
            ' left out and one ending at 09:59 is kept.
            eHistorico = dataHoraFimAula < dataTermoMinima
            If Not eHistorico Then Continue For
            ' Ids missing from the dictionaries fall back to new, empty objects, so the name
            ' lookups below run without a null check.
            Dim disciplina = hashDisciplinasIdent.Try(disciplinaId, New DALENSINOBASICO.Disciplina)
            Dim professor = hashProfessoresIdent.Try(professorId, New InovarDal.DALIDENT.Professor)
            Dim professorNome = professor.Nome

            ' Support slots are not tied to a class, year or school here, so these fields are
            ' blanked or zeroed.
            evento.Ano = ""
            evento.AnoId = 0
            evento.Escola = ""
            evento.EscolaId = 0
            evento.GrupoOpcaoId = 0
            evento.TipoDisciplinaId = 0
            evento.Turma = ""
            evento.TurmaId = 0
            evento.Turno = 0
            evento.Dia = diaRef
            ' The group is appended to the discipline name; for example, name "X" with group "2"
            ' gives "X (2)".
            evento.Disciplina = disciplina.NomeExtenso & " (" & grupoApoio & ")"
            evento.DisciplinaId = disciplinaId
            evento.HoraInicio = hi
            evento.HoraTermo = ht
            evento.Professor = professorNome
            evento.ProfessorId = professorId

            result.Add(evento)
        Next

        Return result
    End Function

#End Region

#Region "Profissional"

    Public Shared Function Get_EventoEmFaltaApoiosProfissional(ByVal dataInicio As DateTime, ByVal dataTermoMinima As DateTime, anolectivo As Integer, ignorarRegistosComFaltaProfessor As Boolean, valida_DiasMinutos_e_NovoLimite As Boolean,
                                                             Optional ByVal pkProfessor As Integer = Nothing) As List(Of SumariosService.EventoEmFalta)
        Dim _Util As New GLOBAL_.UtilService

        '#### Todos os horários dos apoios de um professor
        Dim _sqlNS = InovarDal.DALIDENT.DB.Select().From(Horario.Schema).BuildSqlStatement() + " WHERE " +
                         _Util.SQLIsBetweenParam(Horario.Columns.Dia, "dataInicio", "dataTermoMinima") +
                         " AND ISNULL(" + Horario.Columns.GrupoApoio + ", '') <> '' AND " + Horario.Columns.AplicacaoOrigem + " = @App "

        ' As above, @pkProfessor is always supplied, but it is referenced only for positive ids.
        If pkProfessor > 0 Then
            _sqlNS = _sqlNS + " AND " + Horario.Columns.Fk_Professor + " = @pkProfessor"
        End If

        ' The professional origin value goes in as a query parameter instead of being written into
        ' the SQL text.
        Dim dataTable = SQL.Q(BdItem.i9_manager, _sqlNS, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermoMinima", dataTermoMinima), SQL.Parameter("pkProfessor", pkProfessor), SQL.Parameter("App", CInt(AppItem.Profissional)))
        '#### Todos os horários dos apoios de um professor - Fim

        '#### Sumários Apoios
        Dim _sqlSumarios As String = DAL.DB.Select(CStr(0) + " TurmaId", "ISNULL(" + DAL.SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & ", 0) DisciplinaId",
                                      "LEFT(CONVERT(VARCHAR, " + DAL.SumarioApoioIndividual.DataSumarioColumn.QualifiedName & ", 112), 10) Dia",
                                      "ISNULL(" + DAL.AnoLectivoTempoLectivoTurma.HoraInicioColumn.QualifiedName & ", '') HoraInicio",
                                      "ISNULL(" + DAL.AnoLectivoTempoLectivoTurma.HoraTermoColumn.QualifiedName & ", '') HoraTermo",
                                      "ISNULL(" + DAL.SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & ", 0) ProfessorId",
                                      "ISNULL(" + DAL.SumarioApoioIndividual.GrupoColumn.QualifiedName & ", 0) GrupoApoio") _
                          .From(DAL.SumarioApoioIndividual.Schema).InnerJoin(DAL.AnoLectivoTempoLectivoTurma.Pk_AnoLectivoTempoLectivoColumn, DAL.SumarioApoioIndividual.Fk_TempoLectivoColumn).BuildSqlStatement() + " WHERE " +
                          _Util.SQLIsBetweenParam(DAL.SumarioApoioIndividual.Columns.DataSumario, "dataInicio", "dataTermoMinima")

        If pkProfessor > 0 Then
            _sqlSumarios = _sqlSumarios + " AND " + DAL.SumarioApoioIndividual.Columns.Fk_Professor + " = @pkProfessor"
        End If

        Dim dataTableSumarios = SQL.Q(BdItem.i9_profissional, _sqlSumarios, SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermoMinima", dataTermoMinima), SQL.Parameter("pkProfessor", pkProfessor))
        '#### Sumários Apoios - Fim

        Dim _LookupFaltas As LookupFaltasProfessorApoios = New LookupFaltasProfessorApoios(dataInicio, dataTermoMinima, AppItem.Profissional, pkProfessor)
        ' The lookups are built with the same range and teacher as the slot query; the absence
        ' lookup receives the professional origin.
        Dim lookupSumarios As LookupSumariosApoios = LookupSumariosApoios.InitProfissional(dataInicio, dataTermoMinima, pkProfessor)

        '### DECLARAÇÕES NECESSÁRIAS PARA O SISTEMA
        Dim disciplinasIds As List(Of Integer) = dataTable.Distinct(Horario.Columns.Fk_Disciplina)
        ' Discipline names come from the professional dictionary, while teachers still come from
        ' the shared identity dictionary.
        Dim hashDisciplinasProfissional = UtilService.HashDisciplinasProfissional(disciplinasIds)
        Dim hashProfessoresIdent = UtilService.DaIdentProfs(dataTable.Distinct(Horario.Columns.Fk_Professor))

        Dim result As List(Of SumariosService.EventoEmFalta) = New List(Of SumariosService.EventoEmFalta)

        'novos limites para sumário
        Dim configuracao As New BriteRix.DAL.Configuracao(BriteRix.DAL.Configuracao.Columns.Fk_Escola, 1)

        For Each dr As DataRow In dataTable.Rows
            Dim diaRef As DateTime = dr.Try(Horario.Columns.Dia, New DateTime(1900, 1, 1))
            Dim hi As String = dr.Try(Horario.Columns.HoraInicio)
            Dim ht As String = dr.Try(Horario.Columns.HoraTermo)
            Dim disciplinaId = dr.Try(Horario.Columns.Fk_Disciplina, 0)
            Dim professorId = dr.Try(Horario.Columns.Fk_Professor, 0)
            Dim grupoApoio = dr.Try(Horario.Columns.GrupoApoio)

            ' Negative teacher ids are skipped; zero passes through.
            If professorId < 0 Then
                Continue For
            End If

            ' With validation on and both limits zero, every slot is skipped.
            If valida_DiasMinutos_e_NovoLimite Then
                If configuracao.NumeroMaximoMinutosParaFazerSumario <> 0 OrElse
                    configuracao.NumeroMaximoDiasParaFazerSumario <> 0 Then

                    ' Start and end are built only inside this branch because only the extension
                    ' match below needs them.
                    Dim inicio = diaRef.Date.AddTime(hi)
                    Dim termo = diaRef.Date.AddTime(ht)

                    ' The day, requested range, school year and configuration decide the summary
                    ' deadline; when the result's IsValid is true, the slot is skipped before any
                    ' extension lookup.
                    Dim DataForaPrazoValidadeSumario = TalroZo.Profissional.SumariosService.VerificaDataValidadeSumario(diaRef, dataInicio, dataTermoMinima, 0, 0, False, anolectivo, configuracao)
                    If DataForaPrazoValidadeSumario.IsValid Then
                        Continue For
                    End If

                    Dim listaLimites = New NovosLimitesParaSumarioService().GetLimitesDoProfessor(professorId, inicio, termo)

                    ' The same exact match on discipline, ModalidadeEnsino 0, start and end
                    ' applies, and only the first match's NovoLimite is compared with now.
                    Dim limites As List(Of GalmelioDal.DALENSINOBASICO.NovosLimitesParaSumario) = listaLimites.Where(Function(x) x.Fk_Disciplina = disciplinaId AndAlso x.ModalidadeEnsino = 0 AndAlso x.Inicio = inicio AndAlso x.Termo = termo).ToList()

                    If limites.Any() AndAlso limites.First().NovoLimite >= Date.Now Then
                        Continue For
                    End If
                Else
                    Continue For
                End If

            End If

            Dim evento As New SumariosService.EventoEmFalta
            Dim emFalta = False

            ' As in basic education, the absence is checked first and can drop the slot when
            ' ignorarRegistosComFaltaProfessor is set.
            Dim temFalta = _LookupFaltas.TemFalta(professorId, diaRef, hi, ht, grupoApoio)
            If temFalta Then
                If ignorarRegistosComFaltaProfessor Then Continue For

                evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.Falta
                emFalta = True
            End If

            If Not emFalta Then
                ' The first check looks for any summary (NaoElaborado if none); the
                ' teacher-specific check gives NaoAssinado.
                If Not lookupSumarios.TemSumario(diaRef, hi, ht, disciplinaId, grupoApoio) Then
                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                    emFalta = True
                End If

                If Not emFalta AndAlso Not lookupSumarios.TemSumario(professorId, diaRef, hi, ht, disciplinaId, grupoApoio) Then
                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoAssinado
                    emFalta = True
                End If
            End If

            If Not emFalta Then
                Continue For
            End If

            'verificar se é histórico (terminado)
            Dim dataHoraFimAula As DateTime = diaRef.AddTime(ht)
            Dim eHistorico As Boolean
            ' Only slots that end strictly before dataTermoMinima are kept.
            eHistorico = dataHoraFimAula < dataTermoMinima
            If Not eHistorico Then Continue For
            ' Unknown discipline or teacher ids give empty objects instead of failing.
            Dim disciplina = hashDisciplinasProfissional.Try(disciplinaId, New DAL.Disciplina)
            Dim professor = hashProfessoresIdent.Try(professorId, New InovarDal.DALIDENT.Professor)
            Dim professorNome = professor.Nome

            ' Class, year and school fields are blanked because support events carry only day,
            ' times, discipline, group and teacher.
            evento.Ano = ""
            evento.AnoId = 0
            evento.Escola = ""
            evento.EscolaId = 0
            evento.GrupoOpcaoId = 0
            evento.TipoDisciplinaId = 0
            evento.Turma = ""
            evento.TurmaId = 0
            evento.Turno = 0
            evento.Dia = diaRef
            evento.Disciplina = disciplina.NomeExtenso & " (" & grupoApoio & ")"
            evento.DisciplinaId = disciplinaId
            evento.HoraInicio = hi
            evento.HoraTermo = ht
            evento.Professor = professorNome
            evento.ProfessorId = professorId

            result.Add(evento)
        Next

        ' The list keeps the order of the slot query's rows and may be empty.
        Return result
    End Function
#End Region

End Class
End Namespace
