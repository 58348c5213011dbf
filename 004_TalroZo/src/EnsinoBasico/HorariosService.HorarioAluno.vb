' Checks teachers for timetable clashes and builds a student's list of timetable slots from
' several sources. The clash check queries each teacher's slots on one day, keeps those whose
' times overlap the given interval in a different class, and turns each into a readable message.
' The student timetable first loads the student's enrolment offers and then fetches the matching
' Horario rows. Those rows are joined back to the offers in memory to label each slot. The public
' overload adds agenda, regular or vocational, evaluation, support and activity slots, then drops
' slots for disciplines the enrolment does not attend.
Option Strict Off

Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports InovarDal.DALMISI
Imports i9.Services
Imports MilaLia.Core
Imports System.Data.SqlClient
Imports MilaLia.Core.Services
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Partial Public Class HorariosService

        ''' <summary>
        ''' Returns one message per clashing slot, formatted as teacher name » year-and-class label
        ''' - discipline full name (start - end), for every teacher in LPKsDocentes. An empty list
        ''' means no clash was found or no teacher was given. A separate query runs for each
        ''' teacher, so the cost grows with the length of the list.
        ''' </summary>
        Public Function CheckDocentesJaComHorarioAtribuido(LPKsDocentes As List(Of Integer), FKTurma As Integer, Dia As Date, HoraInicio As String, HoraTermo As String, CheckProfissional As Boolean) As List(Of String)
            Dim m_list As List(Of String) = New List(Of String)()

            'Se não tiver professores na lista não valida nada
            If LPKsDocentes.Count = 0 Then Return m_list

            ' Duplicate ids are not removed, so a teacher listed twice produces each of their
            ' messages twice.
            For Each p As Integer In LPKsDocentes

                ' A zero id stands for an empty teacher slot and is skipped without touching the
                ' database.
                If p = 0 Then Continue For

                'Procura o prof na bd.
                Dim prof As New InovarDal.DALIDENT.Professor(p)

                'Constroi a query para a bd.

                Dim query As String = "SELECT " & InovarDal.DALIDENT.Horario.Fk_TurmaColumn.QualifiedName & ", " & InovarDal.DALIDENT.Horario.Fk_DisciplinaColumn.QualifiedName & ", " & InovarDal.DALIDENT.Horario.HoraInicioColumn.QualifiedName & ", " & InovarDal.DALIDENT.Horario.HoraTermoColumn.QualifiedName & " "
                ' The query is rebuilt for every teacher even though only the @pkD value changes
                ' between iterations.
                query += "FROM " & InovarDal.DALIDENT.Tables.Horario & " "
                ' Only slots on the same day for the teacher being checked are considered; the
                ' overlap test below narrows these further.
                query += "WHERE (" & InovarDal.DALIDENT.Horario.DiaColumn.QualifiedName & " = @Dia) AND (" & InovarDal.DALIDENT.Horario.Fk_ProfessorColumn.QualifiedName & " = @pkD) "
                query += "AND (("

                ' Times are compared as text with the colons removed, so "08:30" becomes "0830".
                ' This only orders correctly when every stored and passed time is zero-padded to
                ' the same width. The four tests cover the new slot's start or end falling inside
                ' an existing slot, and an existing slot's start or end falling inside the new
                ' one. Together they catch partial overlap and containment in either direction.
                ' A slot ending 0900 does not clash with one starting 0900.
                query += "@HoraInicio >= REPLACE(" & InovarDal.DALIDENT.Horario.HoraInicioColumn.QualifiedName & ", ':', '') AND @HoraInicio < REPLACE(" & InovarDal.DALIDENT.Horario.HoraTermoColumn.QualifiedName & ", ':', '')) "
                query += "OR (@HoraTermo > REPLACE(" & InovarDal.DALIDENT.Horario.HoraInicioColumn.QualifiedName & ", ':', '') AND @HoraTermo <= REPLACE(" & InovarDal.DALIDENT.Horario.HoraTermoColumn.QualifiedName & ", ':', '')) "
                query += "OR (REPLACE(" & InovarDal.DALIDENT.Horario.HoraInicioColumn.QualifiedName & ", ':', '') >= @HoraInicio AND REPLACE(" & InovarDal.DALIDENT.Horario.HoraInicioColumn.QualifiedName & ", ':', '') < @HoraTermo) "
                query += "OR (REPLACE(" & InovarDal.DALIDENT.Horario.HoraTermoColumn.QualifiedName & ", ':', '') > @HoraInicio AND REPLACE(" & InovarDal.DALIDENT.Horario.HoraTermoColumn.QualifiedName & ", ':', '') <= @HoraTermo) "
                query += ") AND "

                ' The slot's own class (@FKTurma) is excluded, so the class being edited never
                ' clashes with itself. Rows with discipline 0 are also left out, and so are rows
                ' with a NULL discipline, because NULL <> 0 is not true in SQL.
                query += "(" & InovarDal.DALIDENT.Horario.Fk_TurmaColumn.QualifiedName & " <> @FKTurma) AND (" & InovarDal.DALIDENT.Horario.Fk_DisciplinaColumn.QualifiedName & " <> 0) "


                ' The times are sent with their colons stripped to match the REPLACE on the stored
                ' columns, and Dia.Date drops any time-of-day part before the day comparison.
                Dim rw As DataTable = SQL.Q(CType(9, MilaLia.Core.Shared.BdItem), query,
                                            SQL.Parameter("Dia", Dia.Date),
                                            SQL.Parameter("pkD", p),
                                            SQL.Parameter("HoraInicio", Replace(HoraInicio, ":", "")),
                                            SQL.Parameter("HoraTermo", Replace(HoraTermo, ":", "")),
                                            SQL.Parameter("FKTurma", FKTurma))
                'Se existir
                For Each row As DataRow In rw.Rows
                    ' The class and discipline are loaded one row at a time to build the label,
                    ' which costs extra database reads for each clash found.
                    Dim _fkTurma As Integer = row.Try("FK_Turma", 0)
                    Dim _turma As New DALENSINOBASICO.Turma(_fkTurma)
                    Dim _fkDisciplina As Integer = row.Try("FK_Disciplina", 0)
                    Dim _disc As New DALENSINOBASICO.Disciplina(_fkDisciplina)

                    ' The label pairs the school year's abbreviated class name with the class
                    ' designation, separated by a space.
                    Dim anoEscolar As New NomeAnoEscolar(_turma.Fk_Ano)
                    Dim _t As String = anoEscolar.NomeAbreviadoParaTurma + " " + _turma.Designacao

                    Dim _noProf As String = prof.Nome + " » " + _t + " - " + _disc.NomeExtenso +
                        " (" + row.Try("HoraInicio", "") + " - " + row.Try("HoraTermo", "") + ")"
                    ' The times in the message come from the stored row, with colons kept, rather
                    ' than from the values passed in.
                    m_list.Add(_noProf)
                Next
            Next

            ' When requested and the vocational subsystem is present, that subsystem's own check
            ' is run as well. It receives class 0 and False, so no class is excluded there and its
            ' own vocational check is not requested.
            If CheckProfissional AndAlso SubSistema.TemProfissional(False) Then
                Dim prof As New Profissional.UtilsHorariosService
                m_list.AddRange(prof.CheckDocentesJaComHorarioAtribuido(LPKsDocentes, 0, Dia, HoraInicio, HoraTermo, False))
            End If

            Return m_list

        End Function

        ''' <summary>
        ''' Builds the student's slots in two steps. It first loads the enrolment's offers, then
        ''' selects Horario rows that either match one of those offers exactly or list the student
        ''' by id. Each row is then labelled using the offers already loaded.
        ''' </summary>
        Private Function Get_HorarioAlunoInovarAlunos(alunoId As Integer, matriculaId As Integer, dataInicio As Date, dataTermo As Date, dataFiltro As Date?) As List(Of DTOHorario)
            Dim horarios As New List(Of DTOHorario)

            ' One row per distinct offer the enrolment holds, excluding enrolment lines whose
            ' situation is 5. The discipline type comes from a left join, so offers without a type
            ' still appear and read as type 0 below.
            Dim turmas As DataTable = DALENSINOBASICO.DB.
                        Select("DISTINCT " & OfertaCurricular.Columns.Fk_Turma, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, OfertaTurno.Columns.Numero, DALENSINOBASICO.Disciplina.Columns.Sigla + " Sigla", DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " Disciplina", OfertaCurricular.Columns.Pk_OfertaCurricular, DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).
                        From(DALENSINOBASICO.LinhaMatricula.Schema).
                        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                        InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                        InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                        LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                        Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(matriculaId).
                        And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                        ExecuteDataSet().Tables(0)

            Dim condsTurmas As New List(Of String)
            For Each t As DataRow In turmas.Rows
                Dim fkTurma As Integer = t.Try(Of Integer)(OfertaCurricular.Columns.Fk_Turma, 0)
                Dim fkDisciplina As Integer = t.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim fkGrupoOpcao As Integer = t.Try(Of Integer)(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim fkTipoDisciplina As Integer = t.Try(Of Integer)(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                Dim numeroTurno As Integer = t.Try(Of Integer)(OfertaTurno.Columns.Numero, 0)

                ' A slot belongs to an offer only when all five of class, discipline, option
                ' group, shift number and discipline type are equal.
                condsTurmas.Add("(" & Horario.Columns.Fk_Turma & " = " & fkTurma & " AND " & Horario.Columns.Fk_Disciplina & " = " & fkDisciplina & " AND " & Horario.Columns.Fk_GrupoOpcaoDisciplinar & " = " & fkGrupoOpcao & " AND " & Horario.Columns.NumeroTurno & " = " & numeroTurno & " AND " & Horario.Columns.Fk_TipoDisciplina & " = " & fkTipoDisciplina & ")")
            Next
            ' Matches the student's id inside a bracketed, comma-separated list without matching
            ' partial numbers, where '[[]' is LIKE's escape for a literal '['. For the list
            ' [12,34,56], student 34 matches the middle pattern ',34,', while student 3 matches
            ' none of the four patterns. A single-entry list such as [34] only matches the last
            ' test.
            condsTurmas.Add("(" & Horario.Columns.ListaAlunos & " LIKE '[[]" & alunoId & ",%' OR " & Horario.Columns.ListaAlunos & " LIKE '%," & alunoId & ",%' OR " & Horario.Columns.ListaAlunos & " LIKE '%," & alunoId & "]' OR cast(" & Horario.Columns.ListaAlunos & " as varchar(4000)) = '[" & alunoId & "]')")

            If Not condsTurmas.Any() Then Return horarios

            Dim strHorario As String = DALIDENT.DB.Select("*").From(Horario.Schema).
                                        LeftOuterJoin(Sala.Pk_SalaColumn, Horario.Fk_SalaColumn).BuildSqlStatement()

            strHorario += " WHERE (" & String.Join(" OR ", condsTurmas) & ")"
            ' BETWEEN includes both dataInicio and dataTermo.
            strHorario += " AND (" & Horario.Columns.Dia & " BETWEEN '" & dataInicio.ToSqlDate & "' AND '" & dataTermo.ToSqlDate & "')"
            If dataFiltro.HasValue Then
                'Caso a aplicação está em modo de refresh. Enviar horários que foram alterados/apagados desde a data de filtro                
                strHorario += " AND (" & Horario.ModifiedOnColumn.QualifiedName & " >= '" & dataFiltro.Value.ToSqlDate & "' OR " & Sala.ModifiedOnColumn.QualifiedName & " >= '" & dataFiltro.Value.ToSqlDate & "')"
            End If

            Dim horariosQ As DataTable = SQL.Q(CType(9, MilaLia.Core.Shared.BdItem), strHorario)

            Dim turmaService As New TurmaService

            ' Option groups and disciplines are loaded once for the distinct ids in the result,
            ' not once per row.
            Dim grupoOpcoesDisciplinares As Dictionary(Of Integer, GrupoOpcaoDisciplinar) = UtilService.HashGrupoOpcaoDisciplinar(horariosQ.Distinct(Horario.Columns.Fk_GrupoOpcaoDisciplinar))
            Dim disciplinas As Dictionary(Of Integer, DALENSINOBASICO.Disciplina) = UtilService.HashDisciplinas(horariosQ.Distinct(Horario.Columns.Fk_Disciplina))

            For Each rowHorario As DataRow In horariosQ.Rows
                Dim pk_Horario As Integer = rowHorario.Try(Horario.Columns.Pk_Horario, 0)
                Dim _alunoId As Integer = alunoId
                Dim _matriculaId As Integer = matriculaId

                ' A missing day becomes 1 January 1900 rather than failing.
                Dim dia As DateTime = rowHorario.Try(Horario.Columns.Dia, New Date(1900, 1, 1))
                Dim horaInicio As String = rowHorario.Try(Horario.Columns.HoraInicio)
                Dim HoraTermo As String = rowHorario.Try(Horario.Columns.HoraTermo)
                Dim NumeroDeTurno As Integer = rowHorario.Try(Horario.Columns.NumeroTurno, 0)
                Dim professorId As Integer = rowHorario.Try(Horario.Columns.Fk_Professor, 0)
                Dim turmaId As Integer = rowHorario.Try(Horario.Columns.Fk_Turma, 0)
                Dim disciplinaId As Integer = rowHorario.Try(Horario.Columns.Fk_Disciplina, 0)
                Dim GrupoDeOpcoesDeDisciplina As Integer = rowHorario.Try(Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim ActividadeNaoLectiva As Integer = rowHorario.Try(Horario.Columns.Fk_ActividadeNaoLectiva, 0)
                Dim SalaDaAula As String = rowHorario.Try(Sala.Columns.Abreviatura)
                Dim GrupoDeApoio As String = rowHorario.Try(Horario.Columns.GrupoApoio)

                Dim fkTipoDisciplina As Integer = rowHorario.Try(Of Integer)(Horario.Columns.Fk_TipoDisciplina, 0)
                Dim fkProfessorActividadeNaoLectiva As Integer = rowHorario.Try(Of Integer)(Horario.Columns.Fk_ProfessorActividadeNaoLectiva, 0)
                Dim pkHorarioAlunosDisciplinaProfessor As Integer = rowHorario.Try(Of Integer)(Horario.Columns.Fk_HorarioAlunosDisciplinaProfessor, 0)
                Dim salaPk As Integer = rowHorario.Try(Of Integer)(Sala.Columns.Pk_Sala, 0)

                'Query OfertaCurricular
                Dim condsOferta As New List(Of String) From {
                        "Fk_Disciplina = " & disciplinaId, "Fk_GrupoOpcaoDisciplinar = " & GrupoDeOpcoesDeDisciplina
                    }

                ' The shift number and class are only required when they are set. A slot with no
                ' shift or class can therefore match an offer of any shift or class.
                If NumeroDeTurno > 0 Then condsOferta.Add("Numero = " & NumeroDeTurno)
                If turmaId > 0 Then condsOferta.Add("Fk_Turma = " & turmaId)
                'Tipo de disciplina
                condsOferta.Add("ISNULL(FK_TipoDisciplina, 0) = " & fkTipoDisciplina)

                ' ISNULL in the filter treats an offer with no discipline type as type 0.
                Dim rowsOferta() As DataRow = turmas.Select(String.Join(" AND ", condsOferta))

                ' When the type-specific match finds nothing, the last condition (the discipline
                ' type) is dropped and the search is retried. For example, a slot with type 3
                ' still takes its labels from an offer of the same discipline that has type 0.
                If rowsOferta.Length = 0 Then
                    condsOferta.RemoveAt(condsOferta.Count - 1)
                    rowsOferta = turmas.Select(String.Join(" AND ", condsOferta))
                End If

                ' "Sem disc." stays as the label when neither an offer nor a known discipline is
                ' found, for example when disciplinaId is 0.
                Dim disciplinaAbreviatura As String = "Sem disc."
                Dim disciplinaStr As String = "Sem disc."
                Dim fkOfertaTurno As Integer = 0
                Dim fkOfertaCurricular As Integer = 0
                Dim letivoDescr As String = ""

                If rowsOferta.Length > 0 Then
                    disciplinaAbreviatura = rowsOferta(0).Try(Of String)("Sigla", "Sem disc.")
                    disciplinaStr = rowsOferta(0).Try(Of String)("Disciplina", "Sem disc.")
                    fkOfertaTurno = rowsOferta(0).Try(Of Integer)("Pk_OfertaTurno", 0)
                    fkOfertaCurricular = rowsOferta(0).Try(Of Integer)("Pk_OfertaCurricular", 0)

                    letivoDescr = turmaService.DaNomeAnoTurma(turmaId)
                ElseIf disciplinaId > 0 Then
                    Dim disc As DALENSINOBASICO.Disciplina = disciplinas.Try(disciplinaId, New DALENSINOBASICO.Disciplina)
                    If disc.Pk_Disciplina > 0 Then
                        disciplinaAbreviatura = If(Not String.IsNullOrWhiteSpace(disc.Sigla), disc.Sigla, disc.NomeExtenso)
                        disciplinaStr = disc.NomeExtenso
                    End If
                End If

                Dim grupoOpcoes As GrupoOpcaoDisciplinar = grupoOpcoesDisciplinares.Try(GrupoDeOpcoesDeDisciplina, New GrupoOpcaoDisciplinar)
                ' The option group's abbreviation is appended to both labels, for example "MAT
                ' (G1)"; a group with no abbreviation adds no suffix.
                If grupoOpcoes.Abreviatura <> "" Then
                    disciplinaAbreviatura &= " (" & grupoOpcoes.Abreviatura & ")"
                    disciplinaStr &= " (" & grupoOpcoes.Abreviatura & ")"
                End If

                ' The constructor is positional, so the order of these arguments must follow its
                ' signature exactly. The empty strings and the 0 fill fields this path does not
                ' supply.
                Dim novoHorario As New DTOHorario(pk_Horario, dia, horaInicio, HoraTermo, NumeroDeTurno,
                                                 GrupoDeApoio, professorId, turmaId, disciplinaId, GrupoDeOpcoesDeDisciplina,
                                                 ActividadeNaoLectiva, salaPk, disciplinaAbreviatura, SalaDaAula, fkOfertaTurno,
                                                 fkOfertaCurricular, "", "", disciplinaStr, 0, "", "", letivoDescr,
                                                 _matriculaId, _alunoId, pkHorarioAlunosDisciplinaProfessor, fkProfessorActividadeNaoLectiva)

                horarios.Add(novoHorario)

            Next

            Return horarios

        End Function

        ''' <summary>
        ''' Merges slots from several sources in a fixed order. Agenda slots come first, and only
        ''' when comAgenda is set and the enrolment date, class and school year are all given. Next
        ''' come regular slots for appItem 2 (plus evaluations when asked) or vocational slots for
        ''' appItem 1. Support and activity slots follow when the same three optional values are
        ''' present.
        ''' </summary>
        Public Function Get_HorarioAlunoInovarAlunos(alunoId As Integer, matriculaId As Integer, dataMatricula As Date?, idTurma As Integer?, anoLetivo As Integer?, dataInicio As Date, dataTermo As Date, dataFiltro As Date?, appItem As MilaLia.Core.Shared.AppItem, mostraDocenteCelHorario As Boolean, comAgenda As Boolean, comAvaliacoes As Boolean) As List(Of DTOHorario)
            Dim horarios As New List(Of DTOHorario)

            If comAgenda AndAlso dataMatricula.HasValue AndAlso idTurma.HasValue AndAlso anoLetivo.HasValue Then
                horarios.AddRange(Get_HorarioAgendaAlunoInovarAlunos(appItem, matriculaId, dataMatricula.Value.Date, alunoId, idTurma.Value, anoLetivo.Value, dataInicio, dataTermo))
            End If

            ' Any other appItem value adds no regular or vocational slots, so only the optional
            ' sources contribute.
            If appItem = CType(2, MilaLia.Core.Shared.AppItem) Then
                horarios.AddRange(Get_HorarioAlunoInovarAlunosRegular(alunoId, matriculaId, dataInicio, dataTermo, dataFiltro, False))

                'Horários de avaliação
                If comAvaliacoes Then
                    horarios.AddRange(Get_HorarioAvaliacaoAlunoInovarAlunos(alunoId, matriculaId, dataInicio, dataTermo))
                End If
            ElseIf appItem = CType(1, MilaLia.Core.Shared.AppItem) Then
                horarios.AddRange(Get_HorarioAlunoInovarAlunosProfissional(alunoId, matriculaId, dataInicio, dataTermo, dataFiltro))
            End If

            'Horário de apoio
            If dataMatricula.HasValue AndAlso idTurma.HasValue AndAlso anoLetivo.HasValue Then
                horarios.AddRange(Get_HorarioApoioAlunoInovarAlunos(appItem, matriculaId, dataMatricula.Value.Date, alunoId, idTurma.Value, anoLetivo.Value, dataInicio, dataTermo, dataFiltro))

                horarios.AddRange(Get_HorarioAtividadeAlunoInovarAlunos(appItem, matriculaId, dataMatricula.Value.Date, alunoId, idTurma.Value, anoLetivo.Value, dataInicio, dataTermo, dataFiltro))
            End If

            Dim disciplinasNaoFrequentadas As List(Of GLOBAL_.HorarioAlunoService.DisciplinaNaoFrequentadaHelper)
            ' The lookup is run for this single enrolment, wrapped in a one-element list.
            disciplinasNaoFrequentadas = GLOBAL_.HorarioAlunoService.GetDisciplinasNaoFrequenta(appItem, {matriculaId}.ToList)

            If Not disciplinasNaoFrequentadas Is Nothing AndAlso disciplinasNaoFrequentadas.Any Then
                ' Filtering is done last so that it applies to slots from every source added
                ' above.
                horarios.RemoveAll(
                    Function(r)
                        Return disciplinasNaoFrequentadas.Any(
                    Function(d)
                        ' Both the discipline and the option group must match, so a discipline
                        ' skipped in one group stays visible in another.
                        Return d.IdDisciplina = r.FK_Disciplina AndAlso d.IdGrupo = r.FK_GrupoOpcaoDisciplinar
                    End Function
                        )
                    End Function
                )
            End If

            Return horarios

        End Function


    End Class

End Namespace
