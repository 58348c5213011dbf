' Reads timetable slots for a date range and turns each into a HorarioEvento, drawing on two
' sources: the BD_HORARIO table and a set of joins over BD_PROFISSIONAL. Each loader runs one
' parameterised query and gathers the distinct foreign keys of the result. It then resolves those
' keys in bulk into dictionaries of classes, disciplines, teachers and rooms, and copies every
' kept row into an event, taking names from those dictionaries or straight from the query.
' GetHorarios appends the professional list to the regular list, while GetCargos separately
' returns only slots tied to a non-teaching activity. No state is kept between calls, and every
' call builds its own lookups.
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports DALPROF = BriteRix.DAL

Namespace Horarios
''' <summary>
''' Holds no fields, so any instance can serve any call, and every public method queries the
''' database afresh.
''' </summary>
Public Class HorarioLoader

    ''' <summary>
    ''' Typed shape for a BD_HORARIO row, with one property for each of the sixteen columns selected
    ''' in GetCargos and GetHorariosRegular, which is what lets ToTypedList fill it; adding a column
    ''' to those queries needs a matching property here.
    ''' </summary>
    Private Class LinhaHorario
        Public Property Pk_Horario As Integer
        Public Property Dia As DateTime
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property NumeroTurno As Integer
        Public Property GrupoApoio As String
        Public Property Fk_Professor As Integer
        Public Property Fk_Turma As Integer
        Public Property Fk_Disciplina As Integer
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Fk_ActividadeNaoLectiva As Integer
        Public Property Fk_Sala As Integer
        Public Property Fk_TipoDisciplina As Integer
        Public Property AplicacaoOrigem As Integer
        Public Property AtividadeAberta As Boolean
        Public Property Fk_ProfessorActividadeNaoLectiva As Integer
    End Class


    ''' <summary>
    ''' Overload that leaves the substitution reason out of professional events and does not narrow
    ''' reassigned professional slots.
    ''' </summary>
    Public Function GetHorarios(dataInicio As DateTime, dataTermo As DateTime, anoLetivo As Integer) As List(Of HorarioEvento)
        Return GetHorarios(dataInicio, dataTermo, anoLetivo, False)
    End Function

    ''' <summary>
    ''' Passing True affects only the professional part, while regular events take their
    ''' substitution reason from the distribution lookup whatever the flag.
    ''' </summary>
    Public Function GetHorarios(dataInicio As DateTime, dataTermo As DateTime, anoLetivo As Integer, incluirMotivoSubstituicaoProfissional As Boolean) As List(Of HorarioEvento)
        Dim result = GetHorariosRegular(dataInicio, dataTermo, anoLetivo)
        ' Regular events come first and professional events are appended after them, with no
        ' sorting or de-duplication across the two sources.
        result.AddRange(GetHorariosProfissional(dataInicio, dataTermo, anoLetivo, incluirMotivoSubstituicaoProfissional))
        Return result
    End Function

    ''' <summary>
    ''' Returns BD_HORARIO slots whose Fk_ActividadeNaoLectiva is positive, with no filter on
    ''' AplicacaoOrigem or GrupoApoio and no distribution check, so every matching row becomes an
    ''' event.
    ''' </summary>
    Public Function GetCargos(dataInicio As DateTime, dataTermo As DateTime, anoLetivo As Integer) As List(Of HorarioEvento)
        Dim u As New GLOBAL_.UtilService()
        ' Both range bounds are truncated with .Date, so a call from 10 March 14:30 to 12 March
        ' 09:00 is queried with midnight of 10 March and midnight of 12 March; the column list
        ' must stay aligned with LinhaHorario.
        Dim dt As DataTable = SQL.Q(BdItem.BD_HORARIO,
                                    DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario,
                                                       DALIDENT.Horario.Columns.Dia,
                                                       DALIDENT.Horario.Columns.HoraInicio,
                                                       DALIDENT.Horario.Columns.HoraTermo,
                                                       DALIDENT.Horario.Columns.NumeroTurno,
                                                       DALIDENT.Horario.Columns.GrupoApoio,
                                                       DALIDENT.Horario.Columns.Fk_Professor,
                                                       DALIDENT.Horario.Columns.Fk_Turma,
                                                       DALIDENT.Horario.Columns.Fk_Disciplina,
                                                       DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar,
                                                       DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva,
                                                       DALIDENT.Horario.Columns.Fk_Sala,
                                                       DALIDENT.Horario.Columns.Fk_TipoDisciplina,
                                                       DALIDENT.Horario.Columns.AplicacaoOrigem,
                                                       DALIDENT.Horario.Columns.AtividadeAberta,
                                                       DALIDENT.Horario.Columns.Fk_ProfessorActividadeNaoLectiva).From(DALIDENT.Horario.Schema).BuildSqlStatement() +
                                                           " WHERE " +
                                                           u.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") +
                                                           " AND " & DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & " > 0",
                                    SQL.Parameter("dataInicio", dataInicio.Date),
                                    SQL.Parameter("dataTermo", dataTermo.Date))


        ' Rows are materialised once and then reused both for collecting keys and for building
        ' events.
        Dim src = dt.ToTypedList(Of LinhaHorario)()
        ' The Where filters the projected class id, so 0 is never looked up; those rows fall back
        ' to dummyTurma below, and FK_Escola and Turma get whatever a newly constructed Turma
        ' holds.
        Dim hashTurmas = EnsinoBasico.UtilService.HashTurma(From x In src Select x.Fk_Turma Where Fk_Turma > 0 Distinct)
        Dim hashProfs = EnsinoBasico.UtilService.DaIdentProfs(From x In src Select x.Fk_Professor Distinct)
        Dim hashSalas = GLOBAL_.SalasService.HashSalas(From x In src Select x.Fk_Sala Distinct)

        Dim r As New List(Of HorarioEvento)(src.Count)

        ' These placeholders are the fallbacks given to Try for keys missing from a dictionary, so
        ' the event fields below read from a newly constructed object in that case; one instance
        ' of each is shared by all rows.
        Dim dummyTurma As New DALENSINOBASICO.Turma
        Dim dummyProf As New DALIDENT.Professor
        Dim dummySala As New DALIDENT.Sala

        For Each row In src
            Dim turmaInfo = hashTurmas.Try(row.Fk_Turma, dummyTurma)
            Dim professorInfo = hashProfs.Try(row.Fk_Professor, dummyProf)
            Dim salaInfo = hashSalas.Try(row.Fk_Sala, dummySala)
            
            ' Activity events carry no curricular data: IdMatrizCurricular is forced to 0 and
            ' Disciplina to an empty string, even though Fk_Disciplina is still copied from the
            ' row, and the Docente block has no start, end or reason.
            r.Add(New HorarioEvento With {
                .PK_Horario = row.Pk_Horario,
                .Dia = row.Dia,
                .HoraInicio = row.HoraInicio,
                .HoraTermo = row.HoraTermo,
                .NumeroTurno = row.NumeroTurno,
                .GrupoApoio = row.GrupoApoio,
                .FK_Professor = row.Fk_Professor,
                .FK_Turma = row.Fk_Turma,
                .FK_Escola = turmaInfo.Fk_Escola,
                .FK_Disciplina = row.Fk_Disciplina,
                .FK_GrupoOpcaoDisciplinar = row.Fk_GrupoOpcaoDisciplinar,
                .FK_ActividadeNaoLectiva = row.Fk_ActividadeNaoLectiva,
                .FK_Sala = row.Fk_Sala,
                .FK_TipoDisciplina = row.Fk_TipoDisciplina,
                .AplicacaoOrigem = row.AplicacaoOrigem,
                .AtividadeAberta = row.AtividadeAberta,
                .FK_ProfessorActividadeNaoLectiva = row.Fk_ProfessorActividadeNaoLectiva,
                .IdMatrizCurricular = 0,
                .Disciplina = "",
                .Turma = turmaInfo.Designacao,
                .Sala = salaInfo.Abreviatura,
                .Docente = New HorarioEvento.DocenteInfo() With {
                    .Nome = professorInfo.Nome,
                    .NIF = professorInfo.NumeroContribuinte
                }
            })
        Next
        Return r
    End Function


    ''' <summary>
    ''' Loads BD_HORARIO teaching slots and keeps only those the distribution lookup for the school
    ''' year confirms, adding the matrix id and the teacher's offer dates and reason from the same
    ''' lookup.
    ''' </summary>
    Private Function GetHorariosRegular(dataInicio As DateTime, dataTermo As DateTime, anoLetivo As Integer) As List(Of HorarioEvento)
        Dim u As New GLOBAL_.UtilService()
        ' Besides the date range, AplicacaoOrigem must equal @app (2), with NULL read as 0 so a
        ' NULL origin never matches; Fk_ActividadeNaoLectiva must be NULL or 0, so no row here has
        ' a positive activity id and none overlaps GetCargos for the same range; and GrupoApoio
        ' must be NULL or empty.
        Dim dt As DataTable = SQL.Q(BdItem.BD_HORARIO,
                                    DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario,
                                                       DALIDENT.Horario.Columns.Dia,
                                                       DALIDENT.Horario.Columns.HoraInicio,
                                                       DALIDENT.Horario.Columns.HoraTermo,
                                                       DALIDENT.Horario.Columns.NumeroTurno,
                                                       DALIDENT.Horario.Columns.GrupoApoio,
                                                       DALIDENT.Horario.Columns.Fk_Professor,
                                                       DALIDENT.Horario.Columns.Fk_Turma,
                                                       DALIDENT.Horario.Columns.Fk_Disciplina,
                                                       DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar,
                                                       DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva,
                                                       DALIDENT.Horario.Columns.Fk_Sala,
                                                       DALIDENT.Horario.Columns.Fk_TipoDisciplina,
                                                       DALIDENT.Horario.Columns.AplicacaoOrigem,
                                                       DALIDENT.Horario.Columns.AtividadeAberta,
                                                       DALIDENT.Horario.Columns.Fk_ProfessorActividadeNaoLectiva).From(DALIDENT.Horario.Schema).BuildSqlStatement() +
                                                           " WHERE " +
                                                           u.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") +
                                                           " AND " &
                                                           "ISNULL(" &
                                                           DALIDENT.Horario.Columns.AplicacaoOrigem &
                                                           ", 0)" &
                                                           " = @app" &
                                                           " AND ISNULL(" & DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & ", 0) = 0" &
                                                           " AND ISNULL(" & DALIDENT.Horario.Columns.GrupoApoio & ", '') = ''",
                                    SQL.Parameter("dataInicio", dataInicio.Date),
                                    SQL.Parameter("dataTermo", dataTermo.Date),
                                    SQL.Parameter("app", 2))


        Dim src = dt.ToTypedList(Of LinhaHorario)()
        ' The dictionaries are built from every queried row, including rows the distribution check
        ' later discards, so their size follows the raw query result and not the returned list.
        Dim hashDisciplinas = EnsinoBasico.UtilService.HashDisciplinas(From x In src Select x.Fk_Disciplina Distinct)
        Dim hashTurmas = EnsinoBasico.UtilService.HashTurma(From x In src Select x.Fk_Turma Distinct)
        Dim hashProfs = EnsinoBasico.UtilService.DaIdentProfs(From x In src Select x.Fk_Professor Distinct)
        Dim hashSalas = GLOBAL_.SalasService.HashSalas(From x In src Select x.Fk_Sala Distinct)

        ' Built once per call and reused for every row: TemDistribuicao and GetOfertaProfessorInfo
        ' take the same seven keys (professor, day, class, discipline, option group, type, turn),
        ' while GetIdMatriz uses only the four curricular ones.
        Dim lookupDistribuicao As New MonitorizacaoSumarios.LookupDistribuicaoRegular(anoLetivo, 0)

        Dim r As New List(Of HorarioEvento)(src.Count)

        Dim dummyDisc As New DALENSINOBASICO.Disciplina
        Dim dummyTurma As New DALENSINOBASICO.Turma
        Dim dummyProf As New DALIDENT.Professor
        Dim dummySala As New DALIDENT.Sala

        For Each row In src
            Dim temDistribuicao = lookupDistribuicao.TemDistribuicao(row.Fk_Professor, row.Dia, row.Fk_Turma, row.Fk_Disciplina, row.Fk_GrupoOpcaoDisciplinar, row.Fk_TipoDisciplina, row.NumeroTurno)
            ' Unconfirmed rows are skipped before any dictionary access, so the result can be
            ' shorter than src even though its capacity was sized to src.Count.
            If Not temDistribuicao Then Continue For

            Dim disciplinaInfo = hashDisciplinas.Try(row.Fk_Disciplina, dummyDisc)
            Dim turmaInfo = hashTurmas.Try(row.Fk_Turma, dummyTurma)
            Dim professorInfo = hashProfs.Try(row.Fk_Professor, dummyProf)
            Dim salaInfo = hashSalas.Try(row.Fk_Sala, dummySala)
            Dim idMatriz = lookupDistribuicao.GetIdMatriz(row.Fk_Turma, row.Fk_Disciplina, row.Fk_GrupoOpcaoDisciplinar, row.Fk_TipoDisciplina)
            ' ofertaProf may be Nothing, and the Docente block below then leaves Inicio, Fim and
            ' IdMotivoSubstituicao as Nothing instead of dereferencing it.
            Dim ofertaProf = lookupDistribuicao.GetOfertaProfessorInfo(row.Fk_Professor, row.Dia, row.Fk_Turma, row.Fk_Disciplina, row.Fk_GrupoOpcaoDisciplinar, row.Fk_TipoDisciplina, row.NumeroTurno)
            ' Unlike GetCargos, Disciplina comes from the discipline dictionary's NomeExtenso and
            ' IdMatrizCurricular from the lookup, while FK_Escola is still derived from the class
            ' dictionary and not from the row.
            r.Add(New HorarioEvento With {
                .PK_Horario = row.Pk_Horario,
                .Dia = row.Dia,
                .HoraInicio = row.HoraInicio,
                .HoraTermo = row.HoraTermo,
                .NumeroTurno = row.NumeroTurno,
                .GrupoApoio = row.GrupoApoio,
                .FK_Professor = row.Fk_Professor,
                .FK_Turma = row.Fk_Turma,
                .FK_Escola = turmaInfo.Fk_Escola,
                .FK_Disciplina = row.Fk_Disciplina,
                .FK_GrupoOpcaoDisciplinar = row.Fk_GrupoOpcaoDisciplinar,
                .FK_ActividadeNaoLectiva = row.Fk_ActividadeNaoLectiva,
                .FK_Sala = row.Fk_Sala,
                .FK_TipoDisciplina = row.Fk_TipoDisciplina,
                .AplicacaoOrigem = row.AplicacaoOrigem,
                .AtividadeAberta = row.AtividadeAberta,
                .FK_ProfessorActividadeNaoLectiva = row.Fk_ProfessorActividadeNaoLectiva,
                .IdMatrizCurricular = idMatriz,
                .Disciplina = disciplinaInfo.NomeExtenso,
                .Turma = turmaInfo.Designacao,
                .Sala = salaInfo.Abreviatura,
                .Docente = New HorarioEvento.DocenteInfo() With {
                    .Nome = professorInfo.Nome,
                    .NIF = professorInfo.NumeroContribuinte,
                    .Inicio = If(ofertaProf Is Nothing, Nothing, ofertaProf.Inicio),
                    .Fim = If(ofertaProf Is Nothing, Nothing, ofertaProf.Fim),
                    .IdMotivoSubstituicao = If(ofertaProf Is Nothing, Nothing, ofertaProf.Fk_MotivoSubstituicao)
                }
            })
        Next
        Return r
    End Function

    ''' <summary>
    ''' Loads professional-subsystem slots from BD_PROFISSIONAL; class and discipline names come
    ''' straight from the joined query, and only teachers and rooms go through dictionaries.
    ''' </summary>
    Private Function GetHorariosProfissional(dataInicio As DateTime, dataTermo As DateTime, anoLetivo As Integer, incluirMotivoSubstituicao As Boolean) As List(Of HorarioEvento)
        ' Without the professional subsystem an empty list is returned, so GetHorarios then yields
        ' only regular events and no query reaches BD_PROFISSIONAL.
        If Not SubSistema.TemProfissional(False) Then Return New List(Of HorarioEvento)


        Dim u As New GLOBAL_.UtilService()

        ' Shared filter for both halves of the UNION: the class must belong to @anoLetivo, the
        ' slot date must fall in the range, and that date must lie within the ProfessorTurno
        ' assignment's Inicio to Fim, inclusive under SQL BETWEEN, so an assignment from 1 to 15
        ' March yields slots on 1 and 15 March but not on 16 March.
        Dim whereCondicionaisProfessoresTurno = _
            DALPROF.Turma.Columns.AnoLectivo & " = @anoLetivo AND " & _
            u.SQLIsBetweenParam(DALPROF.HorarioData.Columns.Data, "dataInicio", "dataTermo") & " AND " & _
            "(" & DALPROF.HorarioData.DataColumn.QualifiedName & " BETWEEN " & DALPROF.ProfessorTurno.InicioColumn.QualifiedName & " AND " & DALPROF.ProfessorTurno.FimColumn.QualifiedName & ")"
        ' With the flag set, a ProfessorTurno row is kept only when it belongs to the professor
        ' named in HorarioProfessore for the slot; without a HorarioProfessore row the ISNULL
        ' falls back to the ProfessorTurno professor itself and the test holds, so only explicitly
        ' reassigned slots are narrowed.
        If incluirMotivoSubstituicao Then
            whereCondicionaisProfessoresTurno &= _
                " AND " & DALPROF.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " = ISNULL(" & DALPROF.HorarioProfessore.Fk_ProfessorColumn.QualifiedName & ", " & DALPROF.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & ")"
        End If

        Dim selColumns As New List(Of String)
        ' Prefixing the first column with DISTINCT turns each half into a SELECT DISTINCT over the
        ' whole column list.
        selColumns.Add("DISTINCT " & DALPROF.HorarioData.Columns.Pk_HorarioDatas)
        selColumns.Add(DALPROF.HorarioData.Columns.Data)
        selColumns.Add(DALPROF.HorarioData.Columns.HoraInicio)
        selColumns.Add(DALPROF.HorarioData.Columns.HoraTermo)
        ' A HorarioProfessore entry overrides the turn's professor; the alias Fk_Professor, like
        ' Numero, Fk_GrupoOpcaoDisciplinar and Fk_MotivoSubstituicao below, is the literal name
        ' the row mapping reads back.
        selColumns.Add("ISNULL(" & DALPROF.HorarioProfessore.Fk_ProfessorColumn.QualifiedName & ", " & DALPROF.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & ") Fk_Professor")
        selColumns.Add(DALPROF.Turma.Columns.Pk_Turma)
        selColumns.Add(DALPROF.Turma.Columns.Fk_EscolaAgrupamento)
        selColumns.Add(DALPROF.Disciplina.Columns.Pk_Disciplina)
        selColumns.Add(DALPROF.Disciplina.Columns.NomeExtenso)
        selColumns.Add(DALPROF.Turma.Columns.Designacao)
        selColumns.Add("ISNULL(" & DALPROF.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) Fk_GrupoOpcaoDisciplinar")
        selColumns.Add(DALPROF.MatrizCurricular.Columns.Pk_MatrizCurricular)
        selColumns.Add(DALPROF.HorarioData.Columns.Fk_Sala)
        selColumns.Add(DALPROF.ProfessorTurno.Columns.Inicio)
        selColumns.Add(DALPROF.ProfessorTurno.Columns.Fim)
        selColumns.Add("ISNULL(" & DALPROF.OfertaTurno.Columns.Numero & ", 0) Numero")
        ' The reason column is selected only on request, so the row mapping reads it under the
        ' same flag; ISNULL turns a missing reason into 0.
        If incluirMotivoSubstituicao Then
            selColumns.Add("ISNULL(" & DALPROF.ProfessorTurno.Fk_MotivoSubstituicaoColumn.QualifiedName & ", 0) Fk_MotivoSubstituicao")
        End If

        ' Both halves of the UNION use this one array, which keeps their column count and order
        ' identical as UNION requires.
        Dim selArrColumns = selColumns.ToArray()

        ' First half: slots tied to a specific turn (Fk_OfertaTurno <> 0) join that OfertaTurno
        ' directly, so only teachers assigned to that turn appear.
        Dim getProfessoresTurnoTurnos = DALPROF.DB.Select(selArrColumns) _
            .From(DALPROF.HorarioData.Schema) _
            .InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.HorarioData.Fk_OfertaCurricularColumn) _
            .InnerJoin(DALPROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALPROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(DALPROF.MatrizCurricular.Pk_MatrizCurricularColumn, DALPROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(DALPROF.Disciplina.Pk_DisciplinaColumn, DALPROF.MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(DALPROF.OfertaTurno.Pk_OfertaTurnoColumn, DALPROF.HorarioData.Fk_OfertaTurnoColumn) _
            .InnerJoin(DALPROF.ProfessorTurno.Fk_OfertaTurnoColumn, DALPROF.OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(DALPROF.Turma.Pk_TurmaColumn, DALPROF.OfertaCurricular.Fk_TurmaColumn) _
            .LeftOuterJoin(DALPROF.HorarioProfessore.Fk_HorarioDatasColumn, DALPROF.HorarioData.Pk_HorarioDatasColumn) _
            .BuildSqlStatement() & " WHERE " & DALPROF.HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " <> 0 AND " & whereCondicionaisProfessoresTurno

        ' Second half: slots with Fk_OfertaTurno = 0 reach OfertaTurno through the curricular
        ' offer instead, so each turn of the offer, and each teacher assigned to it, can yield its
        ' own row for the same slot, distinguished by Numero.
        Dim getProfessoresTurmaTurnos = DALPROF.DB.Select(selArrColumns) _
            .From(DALPROF.HorarioData.Schema) _
            .InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.HorarioData.Fk_OfertaCurricularColumn) _
            .InnerJoin(DALPROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALPROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(DALPROF.MatrizCurricular.Pk_MatrizCurricularColumn, DALPROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(DALPROF.Disciplina.Pk_DisciplinaColumn, DALPROF.MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(DALPROF.OfertaTurno.Fk_OfertaCurricularColumn, DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DALPROF.ProfessorTurno.Fk_OfertaTurnoColumn, DALPROF.OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(DALPROF.Turma.Pk_TurmaColumn, DALPROF.OfertaCurricular.Fk_TurmaColumn) _
            .LeftOuterJoin(DALPROF.HorarioProfessore.Fk_HorarioDatasColumn, DALPROF.HorarioData.Pk_HorarioDatasColumn) _
            .BuildSqlStatement() & " WHERE " & DALPROF.HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " = 0 AND " & whereCondicionaisProfessoresTurno

        ' UNION also drops rows duplicated across the two halves; the three named parameters serve
        ' both halves because they share the WHERE text.
        Dim dt = SQL.Q(BdItem.BD_PROFISSIONAL, getProfessoresTurnoTurnos & vbCrLf & " UNION " & vbCrLf & getProfessoresTurmaTurnos,
                       SQL.Parameter("anoLetivo", anoLetivo),
                       SQL.Parameter("dataInicio", dataInicio.Date),
                       SQL.Parameter("dataTermo", dataTermo.Date)
                       )

        ' Keys come from the aliased Fk_Professor column, so when HorarioProfessore overrides a
        ' slot, that professor's id is the one resolved.
        Dim hashProfs As Dictionary(Of Integer, DALIDENT.Professor) = EnsinoBasico.UtilService.DaIdentProfs(DataTables.Distinct(dt, "Fk_Professor"))
        Dim hashSalas = GLOBAL_.SalasService.HashSalas(DataTables.Distinct(dt, DALPROF.HorarioData.Columns.Fk_Sala))

        Dim r As New List(Of HorarioEvento)(dt.Rows.Count)

        Dim dummyProf As New DALIDENT.Professor
        Dim dummySala As New DALIDENT.Sala

        For Each row As DataRow In dt.Rows
            ' With the flag off the column was never selected, so 0 is used without reading the
            ' row.
            Dim idMotivoSubstituicao As Integer = If(incluirMotivoSubstituicao, DataRows.Try(row, "Fk_MotivoSubstituicao", 0), 0)
            Dim professorInfo = hashProfs.Try(DataRows.Try(row, "Fk_Professor", 0), dummyProf)
            Dim salaInfo = hashSalas.Try(DataRows.Try(row, DALPROF.HorarioData.Columns.Fk_Sala, 0), dummySala)
            ' FK_Escola and the names come straight from the row; activity, discipline type and
            ' activity professor are fixed at 0, and AplicacaoOrigem is stamped as
            ' AppItem.APP_PROFISSIONAL; a reason of 0 or less, including the ISNULL default,
            ' becomes a null Integer?, so 3 stays 3 while a NULL reason gives Nothing.
            r.Add(New HorarioEvento With {
                .PK_Horario = DataRows.Try(row, DALPROF.HorarioData.Columns.Pk_HorarioDatas, 0),
                .Dia = DataRows.Try(Of Date)(row, DALPROF.HorarioData.Columns.Data, Nothing),
                .HoraInicio = DataRows.Try(Of String)(row, DALPROF.HorarioData.Columns.HoraInicio, ""),
                .HoraTermo = DataRows.Try(Of String)(row, DALPROF.HorarioData.Columns.HoraTermo, ""),
                .NumeroTurno = DataRows.Try(row, "Numero", 0),
                .GrupoApoio = "",
                .FK_Professor = DataRows.Try(row, "Fk_Professor", 0),
                .FK_Turma = DataRows.Try(row, DALPROF.Turma.Columns.Pk_Turma, 0),
                .FK_Escola = DataRows.Try(row, DALPROF.Turma.Columns.Fk_EscolaAgrupamento, 0),
                .FK_Disciplina = DataRows.Try(row, DALPROF.Disciplina.Columns.Pk_Disciplina, 0),
                .FK_GrupoOpcaoDisciplinar = DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0),
                .FK_ActividadeNaoLectiva = 0,
                .FK_Sala = DataRows.Try(row, DALPROF.HorarioData.Columns.Fk_Sala, 0),
                .FK_TipoDisciplina = 0,
                .AplicacaoOrigem = AppItem.APP_PROFISSIONAL,
                .AtividadeAberta = False,
                .FK_ProfessorActividadeNaoLectiva = 0,
                .IdMatrizCurricular = DataRows.Try(row, DALPROF.MatrizCurricular.Columns.Pk_MatrizCurricular, 0),
                .Disciplina = DataRows.Try(Of String)(row, DALPROF.Disciplina.Columns.NomeExtenso, ""),
                .Turma = DataRows.Try(Of String)(row, DALPROF.Turma.Columns.Designacao, ""),
                .Sala = salaInfo.Abreviatura,
                .Docente = New HorarioEvento.DocenteInfo() With {
                   .Nome = professorInfo.Nome,
                   .NIF = professorInfo.NumeroContribuinte,
                   .Inicio = DataRows.Try(Of Date)(row, DALPROF.ProfessorTurno.Columns.Inicio, Nothing),
                   .Fim = DataRows.Try(Of Date)(row, DALPROF.ProfessorTurno.Columns.Fim, Nothing),
                   .IdMotivoSubstituicao = If(idMotivoSubstituicao <= 0,
                                              CType(Nothing, Integer?),
                                              New Integer?(idMotivoSubstituicao))
               }
            })
        Next
        Return r
    End Function

End Class
End Namespace
