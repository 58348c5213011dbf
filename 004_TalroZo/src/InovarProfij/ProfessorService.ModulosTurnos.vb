' Builds class-level views of modular-course data: which professor taught which module in a given
' lesson, which modules and curricular disciplines of a class have active professor assignments,
' and a student's module evaluations. Each query loads rows through the SubSonic query builder,
' then resolves module ids to their Cursos_Ufcd records through the course-scoped dictionary from
' DaHashModulosDoCursoPelaTurma(idTurma). Shift labels come from dictionaries keyed by shift-offer
' id whose values are "flag#number" strings; when the flag parses as True, " (T" & number & ")" is
' appended to the label. The two list methods return tables with the same column names, and
' IsModulo tells modules from disciplines.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia
Imports MilaLia.Core.Extensions.Data

Namespace InovarProfij
Partial Public Class ProfessorService

    ''' <summary>
    ''' Returns one (professor name, module label) pair per lesson-summary row matching the class,
    ''' the calendar day of data and the start time, so a lesson shared by two professors yields two
    ''' pairs.
    ''' </summary>
    Public Function DaProfessorEModulosDoSumario(data As DateTime, pkTurma As Integer, horainicio As String) As List(Of Tuple(Of String, String))
        ' Column names are concatenated into the SQL but every value goes in as a parameter.
        ' Matching DAY, MONTH and YEAR separately ignores any time of day stored in DataSumario,
        ' while HoraInicio must equal the given string exactly.
        Dim query = DB.Select(GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_Modulo & " AS Fk_Modulo",
                              GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_Professor & " AS Fk_Professor",
                              GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_OfertaTurnoModulo & " AS Fk_OfertaTurnoModulo").From(GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Schema).BuildSqlStatement() & " WHERE DAY(" & GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.DataSumario & ") = @dataDia " &
                                                                                  " AND MONTH(" & GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.DataSumario & ") = @dataMes " &
                                                                                  " AND YEAR(" & GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.DataSumario & ") = @dataAno " &
                                                                                  " AND " & GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.Fk_Turma & " = @pkTurma " &
                                                                                  " AND " & GalmelioDal.DALENSINOBASICO.ProfessorSumarioModulo.Columns.HoraInicio & " = @horainicio"

        Dim utils = New GLOBAL_.UtilService()

        Dim dtProfessores = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, Core.SQL.Parameter(Of Integer)("dataDia", data.Day),
                                           Core.SQL.Parameter(Of Integer)("dataMes", data.Month),
                                           Core.SQL.Parameter(Of Integer)("dataAno", data.Year),
                                           Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                                           Core.SQL.Parameter(Of String)("horainicio", horainicio))

        Dim result = New List(Of Tuple(Of String, String))

        ' Returning early keeps the later lookups from running with empty id lists.
        If dtProfessores.Rows.Count = 0 Then
            Return result
        End If

        ' Gives professor identifications keyed by id, read at the loop's end with CInt of the
        ' Fk_Professor text.
        Dim professores = EnsinoBasico.UtilService.DaIdentProfs(dtProfessores.Distinct("Fk_Professor"))

        ' Shift flags are computed only for the modules actually present in the matched rows.
        Dim isModAnoParcialmenteLectivo = VerificaSeTemTurnosModulos(pkTurma, CType(dtProfessores.Distinct("Fk_Modulo"), IEnumerable(Of Integer)).ToList())

        Dim dtModulos = DaHashModulosDoCursoPelaTurma(pkTurma)

        For Each row As DataRow In dtProfessores.Rows

            ' The module id must belong to the class's course, because the dictionary holds only
            ' that course's modules and the indexer has no fallback.
            Dim modulo = dtModulos(Core.Extensions.Data.DataRows.Try(row, "Fk_Modulo", 0)).Ufcd

            Dim professor = utils.TryGetValue(row("Fk_Professor"), "")
            Dim IDofertaTurnoModulo = utils.TryGetValue(Of Integer)(row("Fk_OfertaTurnoModulo"), 0)

            ' Example: shift-offer 12 mapped to "True#2" turns label "UFCD X" into "UFCD X (T2)";
            ' "False#1" or a missing key leaves it unchanged.
            If isModAnoParcialmenteLectivo.ContainsKey(IDofertaTurnoModulo) Then
                Dim infoAnoParcial = isModAnoParcialmenteLectivo(IDofertaTurnoModulo).Split("#"c)
                If CBool(infoAnoParcial(0)) Then
                    modulo &= " (T" & infoAnoParcial(1) & ")"
                End If
            End If

            Dim identificacao = professores(CInt(professor))

            result.Add(Tuple.Create(identificacao.Nome, modulo))
        Next

        Return result

    End Function

    ''' <summary>
    ''' Maps each shift-offer id of the class for the given modules to "flag#Numero", where the flag
    ''' is True only when its modular offer has two or more shifts. Example: offer 5 with shifts 11
    ''' (Numero 1) and 12 (Numero 2) gives 11 -&gt; "True#1" and 12 -&gt; "True#2"; an offer with
    ''' only shift 13 gives 13 -&gt; "False#1".
    ''' </summary>
    Public Function VerificaSeTemTurnosModulos(idTurma As Integer, idsDisciplinas As List(Of Integer)) As Dictionary(Of Integer, String)
        Dim tabelaCicloDisciplina = New Dictionary(Of Integer, String)()
        Dim tabelaCicloIdTurno = New Dictionary(Of Integer, Integer)

        ' Grouping on all three selected columns makes each row distinct, and the ordering by
        ' offer then shift number is what lets the loop recognise later shifts of an offer it has
        ' already seen.
        Dim turnos = DB.Select(New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, "Pk_OfertaTurnoModulo", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn, "Fk_OfertaModular", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurnoModulo.NumeroColumn, "Numero", SubSonic.AggregateFunction.GroupBy)).From(DALENSINOBASICO.OfertaTurnoModulo.Schema).
                               InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn).
                               InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
                               Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(idTurma).
                               And(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo).In(idsDisciplinas).
                               OrderAsc(DALENSINOBASICO.OfertaTurnoModulo.Columns.Fk_OfertaModular).
                               OrderAsc(DALENSINOBASICO.OfertaTurnoModulo.Columns.Numero).ExecuteDataSet().Tables(0)

        For Each row As DataRow In turnos.Rows

            Dim idCiclo = CInt(row("Fk_OfertaModular"))
            Dim idOfertaTurnoModulo = CInt(row("Pk_OfertaTurnoModulo"))

            ' True when an earlier row of the same offer was already processed, that is, this is
            ' not the offer's first shift.
            Dim jaExiste = tabelaCicloIdTurno.ContainsKey(idCiclo)

            tabelaCicloDisciplina(idOfertaTurnoModulo) = CStr(jaExiste) & "#" & CInt(row("Numero"))

            If jaExiste Then
                ' Rewrites the previously seen shift of this offer with a True flag while keeping
                ' its number, so the first shift also ends up flagged once a second one appears.
                tabelaCicloDisciplina(tabelaCicloIdTurno(idCiclo)) = CStr(True) & "#" & CInt(tabelaCicloDisciplina(tabelaCicloIdTurno(idCiclo)).Split("#"c)(1))
            End If

            ' Remembers this shift as the latest of its offer for the next row to update.
            tabelaCicloIdTurno(idCiclo) = idOfertaTurnoModulo
        Next

        Return tabelaCicloDisciplina

    End Function

    ''' <summary>
    ''' Keyed by Pk_Curso_Ufcd over every Cursos_Ufcd row, with no filtering by course or class.
    ''' </summary>
    Public Function DaHashModulosDoCursoPelaTurma() As Dictionary(Of Integer, DALMISI.Cursos_Ufcd)
        Dim rCursoModulos = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
        Dim hashModulosCurso = New Dictionary(Of Integer, DALMISI.Cursos_Ufcd)

        For Each cursoModulo As DALMISI.Cursos_Ufcd In rCursoModulos
            hashModulosCurso.Add(cursoModulo.Pk_Curso_Ufcd, cursoModulo)
        Next
        Return hashModulosCurso
    End Function

    ''' <summary>
    ''' Keyed by Pk_Curso_Ufcd but limited to the modules in the matrix of the class's course. The
    ''' ids read from MatrizModular.Fk_Modulo are looked up as Cursos_Ufcd primary keys.
    ''' </summary>
    Public Function DaHashModulosDoCursoPelaTurma(idTurma As Integer) As Dictionary(Of Integer, DALMISI.Cursos_Ufcd)
        Dim cService = New EnsinoBasico.CurriculosService

        Dim IDCurso = cService.DaPKCursoPelaTurma(idTurma)

        ' The Ordem sort only affects the order of the id list; the returned dictionary keeps no
        ' order.
        Dim modulosCurso = DB.Select(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo).From(DALENSINOBASICO.MatrizModular.Schema).Where(DALENSINOBASICO.MatrizModular.Columns.Fk_Curso).IsEqualTo(IDCurso).OrderAsc(DALENSINOBASICO.MatrizModular.Columns.Ordem).ExecuteDataSet().Tables(0)

        Dim idsDisciplinas As New List(Of Integer)

        For Each row As DataRow In modulosCurso.Rows
            idsDisciplinas.Add(Core.Extensions.Data.DataRows.Try(row, DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo, 0))
        Next

        ' Removes repeated module ids from the matrix before they are used in the IN filter.
        Dim distinctModulosDosDocentes = idsDisciplinas.Distinct()

        Dim rDisciplinas = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(distinctModulosDosDocentes).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()

        Dim hashDisciplinas = New Dictionary(Of Integer, DALMISI.Cursos_Ufcd)

        For Each disciplina As DALMISI.Cursos_Ufcd In rDisciplinas
            hashDisciplinas.Add(disciplina.Pk_Curso_Ufcd, disciplina)
        Next
        Return hashDisciplinas
    End Function

    ''' <summary>
    ''' Returns one row per distinct (module, shift number, shift offer, option group) that has an
    ''' active professor in the class. Each row gets a display label, an empty abbreviation, a
    ''' "module#shift#group" key and IsModulo = True, and some rows are then removed by the shift-1
    ''' check.
    ''' </summary>
    Public Function DaModulosTurmaComTurnosProfActivos(pkTurma As Integer) As DataTable
        Dim turmaService = New TurmasService()

        ' Because every other column is grouped, several active professors on the same shift
        ' collapse into one row. Ordem here is a Count under that alias, while the sort uses the
        ' matrix Ordem column.
        Dim modulosComTurnosDocentes As DataTable = DB.Select(New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.MatrizModular.Fk_ModuloColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.OfertaTurnoModulo.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.MatrizModular.OrdemColumn, "Ordem", SubSonic.AggregateFunction.Count),
                               New SubSonic.Aggregate(DALENSINOBASICO.MatrizModular.Fk_GrupoOpcaoModularColumn, "Fk_GrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy)) _
               .From(DALENSINOBASICO.OfertaModuloProfessor.Schema).
               InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, DALENSINOBASICO.OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn).
               InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn).
               InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
               Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma).
               And(DALENSINOBASICO.OfertaModuloProfessor.Columns.Activo).IsEqualTo(1).
               OrderAsc(DALENSINOBASICO.MatrizModular.Columns.Ordem). _
               ExecuteDataSet().Tables(0)


        ' Adds the columns filled in the loop, matching the layout returned by
        ' DaListaDisciplinasTurmaComTurnosProfActivos.
        modulosComTurnosDocentes.Columns.Add("Abreviatura", GetType(String))
        modulosComTurnosDocentes.Columns.Add("Disciplina", GetType(String))
        modulosComTurnosDocentes.Columns.Add("IDDisciplinaIDOfertaTurnoIDGrupoOpcaoDisciplinar", GetType(String))
        modulosComTurnosDocentes.Columns.Add("IsModulo", GetType(Boolean))

        Dim dtModulos = DaHashModulosDoCursoPelaTurma(pkTurma)

        ' Shift flags come from TurmasService rather than this class's VerificaSeTemTurnosModulos.
        ' The split at the lookup below expects the same "flag#number" format.
        Dim isModAnoParcialmenteLectivo = turmaService.VerificaSeTemTurnosModulos(pkTurma, modulosComTurnosDocentes.Distinct(Of Integer)("IDDisciplina").ToList)

        Dim nSeguntoTurnos = New List(Of Integer)

        Dim utils = New GLOBAL_.UtilService()

        For Each row As DataRow In modulosComTurnosDocentes.Rows

            ' Builds a suffix from the option group id, with 0 when the group is null, and appends
            ' it to the module name below.
            Dim disciplinaTemp = EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(utils.TryGetValue(row("Fk_GrupoOpcaoDisciplinar"), 0), False)

            Dim disciplina = dtModulos(Core.Extensions.Data.DataRows.Try(row, "IDDisciplina", 0)).Ufcd

            disciplina = disciplina & disciplinaTemp
            Dim abreviatura = ""

            ' Modules get an empty abbreviation, unlike disciplines, which use their Sigla.
            row("Abreviatura") = abreviatura

            ' Indexes by shift-offer id without a fallback, so every shift returned by the query
            ' must be present in the flag dictionary.
            Dim infoParcial = isModAnoParcialmenteLectivo(Core.Extensions.Data.DataRows.Try(row, "IDOfertaTurno", 0)).Split("#"c)

            Dim novaDisciplina = disciplina & If(CBool(infoParcial(0)), " (T" & infoParcial(1) & ")", "")

            row("Disciplina") = novaDisciplina
            row("IsModulo") = True
            ' Example: module 40, shift offer 7 and no group give "40#7#0".
            row("IDDisciplinaIDOfertaTurnoIDGrupoOpcaoDisciplinar") = Core.Extensions.Data.DataRows.Try(row, "IDDisciplina", 0) &
                "#" & Core.Extensions.Data.DataRows.Try(row, "IDOfertaTurno", 0) & "#" & utils.TryGetValue(row("Fk_GrupoOpcaoDisciplinar"), 0)
            ' Marks the row unchanged so that the later Delete plus AcceptChanges removes it from
            ' the table rather than leaving it in the Deleted state.
            row.AcceptChanges()

            'Obter o numero de turnos para uma disciplina
            Dim rowsDisc = modulosComTurnosDocentes.Select("IDDisciplina = " & Core.Extensions.Data.DataRows.Try(row, "IDDisciplina") & " AND NumeroTurno = 1")

            ' Counts this module's rows with shift number 1. When there are two or more, this
            ' row's shift id is queued for removal whatever its own shift number is.
            If rowsDisc.Length() < 2 Then
                Continue For
            End If

            ' Rows are removed in the second loop, because deleting inside the For Each over Rows
            ' would change the collection being enumerated.
            nSeguntoTurnos.Add(Core.Extensions.Data.DataRows.Try(row, "IDOfertaTurno", 0))
        Next

        'Eliminar as linhas dos turnos diferentes de 1 outros
        For Each idOfertaTurno In nSeguntoTurnos
            ' Selects by shift-offer id, so every row carrying a queued id is removed, not only
            ' the row that queued it.
            Dim listaRows = modulosComTurnosDocentes.Select("IDOfertaTurno = " & idOfertaTurno)

            For Each row In listaRows
                ' Delete followed by AcceptChanges drops the row from the table at once, so the
                ' returned table contains no rows in the Deleted state.
                row.Delete()
                row.AcceptChanges()
            Next
        Next

        Return modulosComTurnosDocentes
    End Function

    ''' <summary>
    ''' Disciplines counterpart of DaModulosTurmaComTurnosProfActivos, built from curricular offers
    ''' with active professors. It returns the same column names with IsModulo = False.
    ''' </summary>
    Public Function DaListaDisciplinasTurmaComTurnosProfActivos(pkTurma As Integer) As DataTable
        ' Sigla is selected twice: once as Abreviatura and once under the composite-key name,
        ' which creates that string column so the loop can overwrite it with
        ' "discipline#shift#group".
        Dim ofertasTurmaDocente As DataTable = DB.Select(New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurnoIDGrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.Disciplina.NomeExtensoColumn, "Disciplina", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(GalmelioDal.DALENSINOBASICO.Disciplina.SiglaColumn, "Abreviatura", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.OrdemColumn, "Ordem", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy)) _
               .From(DALENSINOBASICO.OfertaProfessor.Schema).
               InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).
               InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
               InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
               InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
               Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
               And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsEqualTo(1).
               OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem). _
               ExecuteDataSet().Tables(0)

        ofertasTurmaDocente.Columns.Add("IsModulo", GetType(Boolean))

        Dim turmaService = New EnsinoBasico.TurmaServiceNovoLayout()

        ' Flags come from TurmaServiceNovoLayout.VerificaSeTemTurnos and are read below with the
        ' same "flag#number" split.
        Dim isModAnoParcialmenteLectivo = turmaService.VerificaSeTemTurnos(pkTurma, ofertasTurmaDocente.Distinct(Of Integer)("IDDisciplina"))

        Dim nSeguntoTurnos = New List(Of Integer)

        For Each row As DataRow In ofertasTurmaDocente.Rows

            Dim disciplinaTemp = EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(Core.Extensions.Data.DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0), False)

            ' The option-group suffix goes on both the full name and the abbreviation, so
            ' disciplines in different option groups stay distinguishable.
            Dim disciplina = CStr(row("Disciplina")) & disciplinaTemp
            Dim abreviatura = CStr(row("Abreviatura")) & disciplinaTemp

            row("IsModulo") = False

            row("Abreviatura") = abreviatura

            Dim infoParcial = isModAnoParcialmenteLectivo(Core.Extensions.Data.DataRows.Try(row, "IDOfertaTurno", 0)).Split("#"c)

            Dim novaDisciplina = disciplina & If(CBool(infoParcial(0)), " (T" & infoParcial(1) & ")", "")

            row("Disciplina") = novaDisciplina
            row("IDDisciplinaIDOfertaTurnoIDGrupoOpcaoDisciplinar") = Core.Extensions.Data.DataRows.Try(row, "IDDisciplina", 0) & "#" & Core.Extensions.Data.DataRows.Try(row, "IDOfertaTurno", 0) & "#" & Core.Extensions.Data.DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0)
            row.AcceptChanges()

            'Obter o numero de turnos para uma disciplina
            Dim rowsDisc = ofertasTurmaDocente.Select("IDDisciplina = " & Core.Extensions.Data.DataRows.Try(row, "IDDisciplina", 0) & " AND Fk_GrupoOpcaoDisciplinar = " & Core.Extensions.Data.DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0) & " AND NumeroTurno = 1")

            ' Unlike the module version, the count also matches the option group, so equal
            ' discipline ids in different groups do not trigger removal of each other's shifts.
            If rowsDisc.Length() < 2 Then
                Continue For
            End If

            nSeguntoTurnos.Add(Core.Extensions.Data.DataRows.Try(row, "IDOfertaTurno", 0))
        Next

        'Eliminar as linhas dos turnos diferentes de 1 outros
        For Each idOfertaTurno In nSeguntoTurnos
            ' Shares the deferred-removal pattern of the module list: every row with the queued
            ' shift-offer id is deleted, then accepted.
            Dim listaRows = ofertasTurmaDocente.Select("IDOfertaTurno = " & idOfertaTurno)

            For Each row In listaRows
                row.Delete()
                row.AcceptChanges()
            Next
        Next

        Return ofertasTurmaDocente
    End Function

    ''' <summary>
    ''' Lists a student's module evaluations as DTOs, oldest first, with the module label taken from
    ''' the course of the enrollment's class.
    ''' </summary>
    Public Function DaListaAvaliacoesAlunoProfessor(IDMatricula As Integer, IDProfessor As Integer, IDDisciplina As Integer) As List(Of BriteRix.DALDTOs.DTOAvaliacoesAlunoMatricula)
        Dim matricula = New DALENSINOBASICO.Matricula(IDMatricula)

        Dim dtModulos = DaHashModulosDoCursoPelaTurma(matricula.Fk_Turma)

        Dim res = New List(Of BriteRix.DALDTOs.DTOAvaliacoesAlunoMatricula)()
        Dim dtAvaliacoesAluno = New DataTable
        ' With IDProfessor = 0 every evaluation of the enrollment is returned and IDDisciplina is
        ' not applied. Otherwise both professor and module must match.
        If IDProfessor = 0 Then
            dtAvaliacoesAluno = DB.Select(GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Pk_MatriculaRegistoAvaliacaoModulo,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Matricula,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.DataAvaliacao,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.TipoAvaliacao,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Nota,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Comentarios,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Professor,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Modulo).From(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Schema).
           Where(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Matricula).IsEqualTo(IDMatricula).
           OrderAsc(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.DataAvaliacao).ExecuteDataSet().Tables(0)
        Else
            dtAvaliacoesAluno = DB.Select(GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Pk_MatriculaRegistoAvaliacaoModulo,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Matricula,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.DataAvaliacao,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.TipoAvaliacao,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Nota,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Comentarios,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Professor,
                                       GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Modulo).From(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Schema).
           Where(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Matricula).IsEqualTo(IDMatricula).
           And(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Professor).IsEqualTo(IDProfessor).
           And(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.Fk_Modulo).IsEqualTo(IDDisciplina).
           OrderAsc(DALENSINOBASICO.MatriculaRegistoAvaliacaoModulo.Columns.DataAvaliacao).ExecuteDataSet().Tables(0)
        End If

        For Each rowAMR As DataRow In dtAvaliacoesAluno.Rows
            Dim notaToShow As String = ""
            If CStr(rowAMR("Nota")) <> "" Then
                notaToShow = CStr(rowAMR("Nota"))
            End If
            Dim Comentario = ""

            ' "FK_Modulo" resolves to the Fk_Modulo column because DataRow column lookup falls
            ' back to a case-insensitive match. The module must belong to the course of the
            ' enrollment's class for the dictionary lookup to succeed.
            Dim tempDisc = dtModulos(CInt(rowAMR("FK_Modulo"))).Ufcd
            res.Add(New BriteRix.DALDTOs.DTOAvaliacoesAlunoMatricula(CInt(rowAMR("Pk_MatriculaRegistoAvaliacaoModulo")), CInt(rowAMR("Fk_Matricula")), GLOBAL_.UtilService.CDateMinha(CStr(rowAMR("DataAvaliacao"))), CStr(rowAMR("TipoAvaliacao")), notaToShow, CStr(rowAMR("Comentarios")), CInt(rowAMR("Fk_Professor")), CInt(rowAMR("FK_Modulo")), tempDisc, "", ""))
        Next

        Return res
    End Function

End Class
End Namespace
