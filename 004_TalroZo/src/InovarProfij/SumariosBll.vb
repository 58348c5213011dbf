' Records teachers' lesson summaries and students' absences, for subject classes and for module
' classes, through the SubSonic active-record layer. Saving a summary loads the record by key,
' copies the DTO fields onto it, saves it and then writes a log entry through LogService. Deleting
' a module summary first removes the absences recorded for that lesson, then archives a copy in
' the deleted-summary table, and only then deletes the row. Joint-lesson summaries share one
' SumarioAulasConjuntas value, so saving or deleting one of them acts on every row that carries
' that value. The two Preenche methods build per-subject absence totals for one enrolment. They
' combine a query for the enrolment's lines with a grouped absence-count query and then filter the
' counts in memory.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports System.Collections.Generic
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports System.Linq
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino

Namespace InovarProfij
    ''' <summary>
    ''' The class has no fields: each method creates its own services and records, so calls share no
    ''' state through an instance.
    ''' </summary>
    Public Class SumariosBll

        ''' <summary>
        ''' Creates or updates a subject summary and returns its key. When PK_ProfessorSumario finds
        ''' no row, the record is new (IsNew) and the key returned is the one assigned by Save.
        ''' Otherwise the stored row is overwritten field by field with the DTO values.
        ''' </summary>
        Public Function GravaSumarioProfessor(ByVal sum As TalroZo.DALDTOs.DTOSumarios, ByVal utilizador As String, ByVal ip As String) As Integer

            Dim novoSum = New ProfessorSumario(sum.PK_ProfessorSumario)

            ' The clone is taken before any field is assigned, so it holds the stored values.
            ' SumarioEditado receives this snapshot; cloning after the assignments would pass the
            ' new values instead.
            Dim ant = novoSum.Clone()
            Dim novo As Boolean = False

            If (novoSum.IsNew) Then
                novo = True
            End If

            novoSum.Fk_Professor = sum.FK_Professor
            ' .Date drops the time of day from the summary date. DataGravacao below keeps its time
            ' here, while the module variant truncates it as well.
            novoSum.DataSumario = sum.DataSumario.Date
            novoSum.Fk_Turma = sum.FK_Turma
            novoSum.Fk_Disciplina = sum.FK_Disciplina
            novoSum.DescricaoSumario = sum.DescricaoSumario
            novoSum.DataGravacao = sum.DataGravacao
            novoSum.Fk_OfertaTurno = sum.FK_OfertaTurno
            novoSum.MateriaDaDisciplina = sum.MateriaDaDisciplina
            novoSum.Fk_ProfessorQueFoiSubstituido = sum.FK_ProfessorQueFoiSubstituido
            novoSum.Fk_DisciplinaQueFoiSubstituida = sum.FK_DisciplinaQueFoiSubstituida
            novoSum.Fk_OfertaTurnoDiscSubstituida = sum.FK_OfertaTurnoDiscSubstituida
            novoSum.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
            novoSum.HoraInicio = sum.HoraInicio
            novoSum.HoraTermo = sum.HoraTermo

            ' A user name longer than 50 characters is cut to its first 50 before it reaches
            ' LogService. For example, a 62-character login is logged as its first 50 characters.
            If utilizador.Length > 50 Then
                utilizador = Strings.Left(utilizador, 50)
            End If

            ' Save runs before any logging, so if Save throws, no log entry is written.
            novoSum.Save()

            Dim _LogService = New LogService(utilizador, ip)
            ' A new record is logged with the full saved entity under a fixed identifier string.
            ' An edit is logged from the pre-edit snapshot.
            If (novo) Then
                _LogService.SetLog(Of ProfessorSumario)("657AC0AC-0D4A-40AC-9375-5897C1212FDC", novoSum)
            Else
                _LogService.SumarioEditado(ant)
            End If

            Return novoSum.Pk_ProfessorSumario

        End Function

        ''' <summary>
        ''' Module counterpart of GravaSumarioProfessor. The DTO's subject fields map onto module
        ''' fields: FK_Disciplina becomes Fk_Modulo, FK_OfertaTurno becomes Fk_OfertaTurnoModulo,
        ''' and the substitution keys map the same way. Both DataSumario and DataGravacao are
        ''' truncated to the day.
        ''' </summary>
        Public Function GravaSumarioProfessorModulo(ByVal sum As TalroZo.DALDTOs.DTOSumarios, ByVal utilizador As String, ByVal ip As String) As Integer
            Dim novoSum = New ProfessorSumarioModulo(sum.PK_ProfessorSumario)

            Dim ant = novoSum.Clone()
            Dim novo As Boolean = False

            If (novoSum.IsNew) Then novo = True

            novoSum.Fk_Professor = sum.FK_Professor
            novoSum.DataSumario = sum.DataSumario.Date
            novoSum.Fk_Turma = sum.FK_Turma
            novoSum.Fk_Modulo = sum.FK_Disciplina
            novoSum.DescricaoSumario = sum.DescricaoSumario
            novoSum.DataGravacao = sum.DataGravacao.Date
            novoSum.Fk_OfertaTurnoModulo = sum.FK_OfertaTurno
            novoSum.MateriaDaModulo = sum.MateriaDaDisciplina
            novoSum.Fk_ProfessorQueFoiSubstituido = sum.FK_ProfessorQueFoiSubstituido
            novoSum.Fk_ModuloQueFoiSubstituido = sum.FK_DisciplinaQueFoiSubstituida
            novoSum.Fk_OfertaTurnoModuloSubstituido = sum.FK_OfertaTurnoDiscSubstituida
            novoSum.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
            novoSum.HoraInicio = sum.HoraInicio
            novoSum.HoraTermo = sum.HoraTermo

            If utilizador.Length > 50 Then
                utilizador = Strings.Left(utilizador, 50)
            End If

            novoSum.Save()

            Dim _LogService = New LogService(utilizador, ip)
            ' Here only an edit produces a log entry; a newly created module summary is saved
            ' without one.
            If (Not novo) Then _LogService.SumarioModuloEditado(ant)

            Return novoSum.Pk_ProfessorSumario
        End Function

        ''' <summary>
        ''' Deletes one module summary in a fixed order: its absences first, then a log entry, then
        ''' an archive copy in SumarioApagadoModulo, and last the live row.
        ''' </summary>
        Public Sub ApagaSumarioModulo(ByVal pkSumario As Integer, ByVal utilizador As String, ByVal ip As String)
            ' ApagaFaltaSumario reloads the summary by key to read its date, class, module, shift
            ' and hours, so it must run while the row still exists. Called after the Delete at the
            ' end, it would have nothing to match.
            ApagaFaltaSumario(pkSumario)

            Dim sum = New ProfessorSumarioModulo(pkSumario)
            Dim apagado = New SumarioApagadoModulo()

            Dim _LogService = New LogService(utilizador, ip)
            _LogService.SumarioModuloApagado(sum.Pk_ProfessorSumario, True)
            ' Every field is copied from the loaded summary. Fk_ProfessorSumarioModulo keeps the
            ' original key, so the archive row can be traced back to the deleted summary.
            apagado.DataGravacao = sum.DataGravacao
            apagado.DataSumario = sum.DataSumario
            apagado.DescricaoSumario = sum.DescricaoSumario
            apagado.Fk_Modulo = sum.Fk_Modulo
            apagado.Fk_ModuloQueFoiSubstituido = sum.Fk_ModuloQueFoiSubstituido
            apagado.Fk_OfertaTurno = sum.Fk_OfertaTurnoModulo
            apagado.Fk_OfertaTurnoModSubstituido = sum.Fk_OfertaTurnoModuloSubstituido
            apagado.Fk_Professor = sum.Fk_Professor
            apagado.Fk_ProfessorQueFoiSubstituido = sum.Fk_ProfessorQueFoiSubstituido
            apagado.Fk_ProfessorSumarioModulo = sum.Pk_ProfessorSumario
            apagado.Fk_TempoLectivoTurma = sum.Fk_TempoLectivoTurma
            apagado.Fk_Turma = sum.Fk_Turma
            apagado.MateriaDaDisciplina = sum.MateriaDaModulo
            apagado.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
            apagado.HoraInicio = sum.HoraInicio
            apagado.HoraTermo = sum.HoraTermo
            apagado.Save()

            ' The live row is removed only after apagado.Save has returned, so an exception there
            ' leaves the summary in place.
            ActiveRecord(Of ProfessorSumarioModulo).Delete(pkSumario)
        End Sub

        ''' <summary>
        ''' Removes the absences recorded for the lesson of a module summary. A first query collects
        ''' the keys of the matching absences, and a second statement deletes exactly those keys
        ''' with an IN list.
        ''' </summary>
        Public Sub ApagaFaltaSumario(ByVal pkSumario As Integer)
            Dim s = New ProfessorSumarioModulo(pkSumario)
            Dim us = New GLOBAL_.UtilService()
            ' The base match is every absence of a student enrolled in the summary's class. The
            ' date test comes from SQLDateEqual against @DataSumario, and the class test compares
            ' Matricula.Fk_Turma with @Fk_Turma.
            Dim sql = DALENSINOBASICO.DB.Select(MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo & " AS Pk_MatriculaFalta").
                From(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Schema).
                InnerJoin(GalmelioDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Fk_MatriculaColumn).
                InnerJoin(GalmelioDal.DALENSINOBASICO.LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).BuildSqlStatement() & " WHERE " & us.SQLDateEqual(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta, "@DataSumario") & " AND " & GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma & " = @Fk_Turma"
            Dim ts = New TurmaServiceNovoLayout()
            ' The narrower filters apply only when the class lookup does not flag Secundario. In
            ' that case an absence must also have the same module and the exact same start and end
            ' hours as the summary. When the flag is set, every absence of the class on that day
            ' matches.
            If Not (ts.VerificaAnoTurmaPelaTurma(s.Fk_Turma))(NivelEnsino.Secundario) Then
                sql &= " AND " & GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Columns.Fk_Modulo & " = @Fk_Modulo " & " AND " & GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Columns.HoraInicio & " = @HoraInicio " & " AND " & GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Columns.HoraTermo & " = @HoraTermo "

                ' A shift key of 0 or less adds no shift test, so absences on any enrolment line
                ' qualify. A positive key restricts the match to lines of that shift. For example,
                ' a summary with Fk_OfertaTurnoModulo 40 only matches absences on lines of shift
                ' 40.
                If s.Fk_OfertaTurnoModulo > 0 Then sql &= " AND " & GalmelioDal.DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo & " = " & s.Fk_OfertaTurnoModulo
            End If
            ' Q runs the assembled text with bound parameters. Distinct reduces the result to the
            ' unique absence keys that feed the IN clause below.
            Dim lista = Q(SubSonicProviderHelpers.Basico, sql, Parameter("DataSumario", s.DataSumario), Parameter("Fk_Turma", s.Fk_Turma), Parameter("Fk_Modulo", s.Fk_Modulo), Parameter("HoraInicio", s.HoraInicio), Parameter("HoraTermo", s.HoraTermo)).
                Distinct("Pk_MatriculaFalta")

            ' The delete works from the key list instead of repeating the match, so exactly the
            ' rows found above are removed. An empty list leaves the IN with no keys.
            DALENSINOBASICO.DB.Delete().From(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Schema).
                Where(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo).In(lista).
                Execute()
        End Sub

        ''' <summary>
        ''' Applies a list of absence changes. A type of 0 clears an absence; any other type creates
        ''' or updates one. Deletions run immediately inside the loop, while creates and updates are
        ''' gathered and written by a single BatchSave after it.
        ''' </summary>
        Public Sub GravaFaltaAluno(faltas As List(Of TalroZo.DALDTOs.DTOFaltasAlunoAula))
            Dim listaOk = New MatriculaFaltaModuloCollection()

            For Each falta As TalroZo.DALDTOs.DTOFaltasAlunoAula In faltas
                If (falta.ID_TipoFalta = 0) Then
                    ' Only an existing absence (key above 0) is deleted. An entry with type 0 and
                    ' key 0 describes no stored absence and is skipped.
                    If (falta.ID_FaltaMatricula > 0) Then
                        ActiveRecord(Of MatriculaFaltaModulo).Delete(falta.ID_FaltaMatricula)
                    End If
                Else
                    ' A key of 0 gives a new record; a positive key loads the stored absence so
                    ' its fields are overwritten. The DTO's subject key is stored as the module
                    ' key.
                    Dim f = New MatriculaFaltaModulo(falta.ID_FaltaMatricula)

                    f.Fk_Matricula = falta.ID_Matricula
                    f.Fk_TipoFalta = falta.ID_TipoFalta
                    f.Fk_Modulo = falta.ID_Disciplina
                    f.DataFalta = falta.Data
                    f.Fk_LinhaMatriculaModulo = falta.ID_LinhaMatricula
                    f.HoraInicio = falta.HoraInicio
                    f.HoraTermo = falta.HoraTermo
                    listaOk.Add(f)
                End If
            Next

            listaOk.BatchSave()
        End Sub

        ''' <summary>
        ''' Builds absence totals for one enrolment in one class, counting up to and including the
        ''' given day. The result has one DTO per enrolment line, in MatrizModular.Ordem order. Each
        ''' DTO is labelled with the module's Ufcd code, taken from the course hash for the class.
        ''' </summary>
        Public Function PreencheFaltasAlunoTurmaModulos(ByVal dia As Date, ByVal pkAluno As Integer, ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal anoLectivo As Integer, ByVal carregaAdicaoCurricular As Boolean) As List(Of DTOFaltasAlunoDirectorTurmaModulo)
            Dim l = New List(Of DTOFaltasAlunoDirectorTurmaModulo)

            Dim serializationService = New GLOBAL_.UtilService()
            Dim uService = New TalroZo.EnsinoBasico.UtilService()
            Dim estatutoAlunoService = New TalroZo.EnsinoBasico.EstatutoAlunoService()
            Dim matriculaService = New TalroZo.EnsinoBasico.MatriculaService
            Dim profService = New ProfessorService()
            ' The hash is keyed by module key. Every module on the enrolment must be present in
            ' it, because the loop reads .Ufcd directly from the entry.
            Dim hashModulosCurso = profService.DaHashModulosDoCursoPelaTurma(pkTurma)
            Dim turma = New Turma(pkTurma)
            Dim curso = New DALENSINOBASICO.Curso()

            ' Selects the enrolment lines of this matricula in this class, excluding situation 5,
            ' joined through shift and offer to the matrix row. MaxFaltas comes from the modular
            ' offer. The aliases match the subject variant (Pk_Disciplina, PK_MatrizCurricular),
            ' so both methods handle rows the same way.
            Dim dtModulosMatricula As DataTable = DALENSINOBASICO.DB.Select(
            DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo & " AS Pk_Disciplina",
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " AS Pk_LinhaMatricula",
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " AS Fk_SituacaoMatricula",
            DALENSINOBASICO.MatrizModular.Columns.Fk_GrupoOpcaoModular & " AS Fk_GrupoOpcaoDisciplinar",
            DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular & " AS PK_MatrizCurricular",
            DALENSINOBASICO.OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " AS Pk_OfertaTurno",
            DALENSINOBASICO.OfertaModular.Columns.MaximoFaltas & " AS MaxFaltas").
                From(DALENSINOBASICO.LinhaMatriculaModulo.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
                Where(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_Matricula).
                IsEqualTo(pkMatricula).
                And(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).
                IsNotEqualTo(5).
                And(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).
                IsEqualTo(pkTurma).
                OrderAsc(DALENSINOBASICO.Tables.MatrizModular & "." & DALENSINOBASICO.MatrizModular.Columns.Ordem).
                ExecuteDataSet().Tables(0)

            ' Counts absences grouped by type, enrolment line, day, module and matricula, so each
            ' result row is the number of absences of one type on one line on one date.
            ' BuildSqlStatement returns only the SELECT text, so the HAVING clause can be appended
            ' below.
            Dim totalFaltasdaMatricula As String = DALENSINOBASICO.DB.Select(
                New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Fk_TipoFaltaColumn, "IDTipoFalta", AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Fk_TipoFaltaColumn, "Total", AggregateFunction.Count),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn, "Fk_LinhaMatricula", AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.DataFaltaColumn, AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatrizModular.Fk_ModuloColumn, "Fk_Disciplina", AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn, "Fk_Matricula", AggregateFunction.GroupBy)).From(GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Schema).
                InnerJoin(GalmelioDal.DALENSINOBASICO.LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, GalmelioDal.DALENSINOBASICO.MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, DALENSINOBASICO.LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).BuildSqlStatement()

            ' The HAVING keeps groups dated on or before @dia; CONVERT style 105 reads dd-mm-yyyy.
            ' A group must also either belong to one of this enrolment's lines, or belong to this
            ' matricula and one of its modules. The second branch picks up absences recorded on
            ' another line of the same matricula for the same module. Both IN lists are built from
            ' dtModulosMatricula, so that table must be loaded first.
            totalFaltasdaMatricula &= " HAVING " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta & " <= CONVERT(datetime,@dia, 105) AND " & "(" & DALENSINOBASICO.MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo & " IN " & GLOBAL_.UtilService.BuildIN(dtModulosMatricula.Distinct(Of Integer)("Pk_LinhaMatricula"), "") & " OR " & "(" & DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " = @pkMatricula " & " AND " & DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(dtModulosMatricula.Distinct(Of Integer)("Pk_Disciplina"), "") & ")" & ")"

            ' @dia is passed as text formatted by CDateddMMyyyy for the CONVERT above.
            ' @pkMatricula is a bound parameter, while the IN lists are written into the text.
            Dim dtFaltas As DataTable = Q(SubSonicProviderHelpers.Basico, totalFaltasdaMatricula, Parameter("dia", serializationService.CDateddMMyyyy(dia)), Parameter("pkMatricula", pkMatricula))

            'Começa aqui o tratamento das disciplinas dentro do curriculo do aluno
            Dim lSituacoesEncontradas As List(Of Integer) = New List(Of Integer)()
            Dim dtModsAdicaoCurricular As DataTable = New DataTable()
            ' All situation keys are collected before HashSituacao, so one lookup table serves
            ' every row. A situation value that cannot be read falls back to key 1 in the loop.
            lSituacoesEncontradas.AddRange(dtModulosMatricula.Distinct(Of Integer)("Fk_SituacaoMatricula"))
            Dim hSituacoesMat = TalroZo.EnsinoBasico.UtilService.HashSituacao(lSituacoesEncontradas)

            For Each rModulosMatricula As DataRow In dtModulosMatricula.Rows
                Dim pkLinhaMatricula = CInt(rModulosMatricula("Pk_LinhaMatricula"))

                ' DataTable.Select returns each row once even when both OR branches match, so no
                ' group is counted twice. For example, groups (type 1, total 2, day A), (type 1,
                ' total 3, day B) and (type 3, total 1, day A) give totalFI 5, totalFJ 1, totalFIE
                ' 0 and totalFJE 0.
                Dim filterFaltas As DataRow() = dtFaltas.Select("(" & "Fk_LinhaMatricula = " & pkLinhaMatricula & ")" & " OR " & "(" & "Fk_Disciplina = " & rModulosMatricula.Try("Pk_Disciplina", 0) & " AND " & "Fk_Matricula = " & pkMatricula & ")")

                ' Types 1 to 4 are summed separately as FI, FIE, FJ and FJE. A row whose type or
                ' total cannot be read counts as 0 through Try.
                Dim totalFI = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 1).Sum(Function(x) x.Try("Total", 0))
                Dim totalFIE = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 2).Sum(Function(x) x.Try("Total", 0))
                Dim totalFJ = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 3).Sum(Function(x) x.Try("Total", 0))
                Dim totalFJE = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 4).Sum(Function(x) x.Try("Total", 0))
                Dim maxFaltas = serializationService.TryGetValue(rModulosMatricula("MaxFaltas"), 0)
                Dim SitMatriculaNome = hSituacoesMat(serializationService.TryGetValue(rModulosMatricula.Item("FK_SituacaoMatricula"), 1)).Abreviatura
                Dim numeroPedido As Integer = 0

                ' Recovered absences are looked up per matrix row, so this makes one call for each
                ' enrolment line.
                Dim totalRecuperadas = estatutoAlunoService.DaTotalFaltasRecuperadasByMatricula(pkMatricula, rModulosMatricula("PK_MatrizCurricular"))
                Dim totalRecuperadasFI As Integer = totalRecuperadas.TotalFI
                Dim totalRecuperadasFJ As Integer = totalRecuperadas.TotalFJ
                ' The arguments are positional. The counts go in the order FI, FJE, FJ, FIE,
                ' followed by 0, the maximum, the module key, the line key, 0 for numeroPedido,
                ' the shift key, the recovered FI and FJ, and True to mark a module row.
                l.Add(New DTOFaltasAlunoDirectorTurmaModulo(hashModulosCurso(CInt(rModulosMatricula("PK_Disciplina"))).Ufcd,
                                                   SitMatriculaNome,
                                                   totalFI,
                                                   totalFJE,
                                                   totalFJ,
                                                   totalFIE,
                                                   0,
                                                   maxFaltas,
                                                   rModulosMatricula("PK_Disciplina"),
                                                   pkLinhaMatricula,
                                                   numeroPedido,
                                                   rModulosMatricula("Pk_OfertaTurno"),
                                                   totalRecuperadasFI, totalRecuperadasFJ, True))
            Next

            For Each adicao As DataRow In dtModsAdicaoCurricular.Rows 'Adicao Curricular 
                Dim SitMatriculaNome = hSituacoesMat(serializationService.TryGetValue(adicao("Fk_SituacaoMatricula"), 1)).Abreviatura

                Dim totalFI = 0
                Dim totalFJ = 0

                For i = 1 To 3
                    totalFI += CInt(adicao("FI" & i & "P"))
                    totalFJ += CInt(adicao("FJ" & i & "P"))
                Next
                Dim totalRecuperadas = estatutoAlunoService.DaTotalFaltasRecuperadasByMatricula(pkMatricula, matriculaService.DaIDMatrizCurricularPelaMatricula(pkMatricula, adicao("PK_Disciplina")))
                Dim totalRecuperadasFI As Integer = totalRecuperadas.TotalFI
                Dim totalRecuperadasFJ As Integer = totalRecuperadas.TotalFJ

                l.Add(New DTOFaltasAlunoDirectorTurmaModulo(hashModulosCurso(CInt(adicao("PK_Disciplina"))).Ufcd,
                                                   SitMatriculaNome,
                                                   totalFI,
                                                   totalFJ,
                                                   0,
                                                   0,
                                                   0,
                                                   0,
                                                   adicao("PK_Disciplina"),
                                                   0,
                                                   0,
                                                   0,
                                                   totalRecuperadasFI, totalRecuperadasFJ, True))

            Next

            Return l
        End Function

        ''' <summary>
        ''' Subject counterpart of PreencheFaltasAlunoTurmaModulos. It computes the same totals from
        ''' MatriculaFaltum and LinhaMatricula and labels each one with the subject's full name plus
        ''' its option-group suffix. When carregaAdicaoCurricular is True, the student's curriculum
        ''' additions follow the regular lines.
        ''' </summary>
        Public Function PreencheFaltasAlunoTurma(ByVal dia As Date, ByVal pkAluno As Integer, ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal anoLectivo As Integer, ByVal carregaAdicaoCurricular As Boolean) As List(Of DTOFaltasAlunoDirectorTurmaModulo)
            Dim l = New List(Of DTOFaltasAlunoDirectorTurmaModulo)

            Dim serializationService = New GLOBAL_.UtilService()
            Dim uService = New TalroZo.EnsinoBasico.UtilService()
            Dim estatutoAlunoService = New TalroZo.EnsinoBasico.EstatutoAlunoService()
            Dim matriculaService = New TalroZo.EnsinoBasico.MatriculaService

            Dim dtDisciplinasMatricula As DataTable = DALENSINOBASICO.DB.Select(
                DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso",
                DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
                DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " AS Pk_LinhaMatricula",
                DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " AS Fk_SituacaoMatricula",
                DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar",
                DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " AS PK_MatrizCurricular",
                DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " AS Pk_OfertaTurno",
                DALENSINOBASICO.OfertaCurricular.Columns.MaximoFaltas & " AS MaximoFaltas").
                From(DALENSINOBASICO.LinhaMatricula.Schema).
                InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).
                IsEqualTo(pkMatricula).
                And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).
                IsNotEqualTo(5).
                And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).
                IsEqualTo(pkTurma).
                OrderAsc(DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                ExecuteDataSet().Tables(0)

            ' This is the same grouped count as in the module variant, over the subject absence
            ' table: each row is one type, line, day, subject and matricula. The HAVING below
            ' restricts it to this enrolment's lines or subjects and to dates up to @dia.
            Dim totalFaltasdaMatricula As String = DALENSINOBASICO.DB.Select(
                New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_TipoFaltaColumn, "IDTipoFalta", AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_TipoFaltaColumn, "Total", AggregateFunction.Count),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn, "Fk_LinhaMatricula", AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.DataFaltaColumn, AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy),
                    New Aggregate(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, "Fk_Matricula", AggregateFunction.GroupBy)).
                    From(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Schema).
                        InnerJoin(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
                        InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement()

            totalFaltasdaMatricula &= " HAVING " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " <= CONVERT(datetime,@dia, 105) AND " & "(" & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " IN " & GLOBAL_.UtilService.BuildIN(dtDisciplinasMatricula.Distinct(Of Integer)("Pk_LinhaMatricula"), "") & " OR " & "(" & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula " & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(dtDisciplinasMatricula.Distinct(Of Integer)("Pk_Disciplina"), "") & ")" & ")"

            Dim dtFaltas As DataTable = Q(SubSonicProviderHelpers.Basico, totalFaltasdaMatricula, Parameter("dia", serializationService.CDateddMMyyyy(dia)), Parameter("pkMatricula", pkMatricula))

            'Começa aqui o tratamento das disciplinas dentro do curriculo do aluno
            Dim lSituacoesEncontradas As List(Of Integer) = New List(Of Integer)()
            Dim dtAdicaoCurricular As DataTable = New DataTable()
            ' Curriculum additions hold their absences as six stored per-period counters rather
            ' than as absence rows. They are read from AdicaoCurriculoAluno only when requested;
            ' otherwise the table stays empty and the second loop adds nothing.
            If carregaAdicaoCurricular Then
                dtAdicaoCurricular = DALENSINOBASICO.DB.Select(
                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso",
                    DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
                    DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula & " AS Fk_SituacaoMatricula",
                    DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " AS FI1P",
                    DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " AS FI2P",
                    DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " AS FI3P",
                    DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " AS FJ1P",
                    DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " AS FJ2P",
                    DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " AS FJ3P"
                 ).From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema).
                     InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn).
                        Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet().Tables(0)

                ' The additions' situation keys go into the same list, so hSituacoesMat also
                ' resolves them in the second loop.
                lSituacoesEncontradas.AddRange(dtAdicaoCurricular.Distinct(Of Integer)("Fk_SituacaoMatricula"))
            End If

            lSituacoesEncontradas.AddRange(dtDisciplinasMatricula.Distinct(Of Integer)("Fk_SituacaoMatricula"))
            Dim hSituacoesMat = TalroZo.EnsinoBasico.UtilService.HashSituacao(lSituacoesEncontradas)

            For Each rDisciplinasMatricula As DataRow In dtDisciplinasMatricula.Rows
                Dim pkLinhaMatricula = CInt(rDisciplinasMatricula("Pk_LinhaMatricula"))

                Dim filterFaltas As DataRow() = dtFaltas.Select("(" & "Fk_LinhaMatricula = " & pkLinhaMatricula & ")" & " OR " & "(" & "Fk_Disciplina = " & rDisciplinasMatricula.Try("Pk_Disciplina", 0) & " AND " & "Fk_Matricula = " & pkMatricula & ")")

                Dim totalFI = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 1).Sum(Function(x) x.Try("Total", 0))
                Dim totalFIE = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 2).Sum(Function(x) x.Try("Total", 0))
                Dim totalFJ = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 3).Sum(Function(x) x.Try("Total", 0))
                Dim totalFJE = filterFaltas.Where(Function(x) x.Try("IDTipoFalta", 0) = 4).Sum(Function(x) x.Try("Total", 0))
                Dim SitMatriculaNome = hSituacoesMat(serializationService.TryGetValue(rDisciplinasMatricula.Item("FK_SituacaoMatricula"), 1)).Abreviatura
                ' The option group is read with CInt, so this column needs a value on every line.
                ' Its suffix from ConstroiGrupoOpcaoDisciplinar is appended to the subject name.
                ' The key itself goes in the slot that the module variant fills with 0.
                Dim fkGrupoDisciplinar = CInt(rDisciplinasMatricula("FK_GrupoOpcaoDisciplinar"))
                Dim nomeDisciplina = CStr(rDisciplinasMatricula("NomeExtenso")) & TalroZo.EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(fkGrupoDisciplinar, False)
                Dim maxFaltas = serializationService.TryGetValue(rDisciplinasMatricula("MaximoFaltas"), 0)

                Dim totalRecuperadas = estatutoAlunoService.DaTotalFaltasRecuperadasByMatricula(pkMatricula, rDisciplinasMatricula("PK_MatrizCurricular"))
                Dim totalRecuperadasFI As Integer = totalRecuperadas.TotalFI
                Dim totalRecuperadasFJ As Integer = totalRecuperadas.TotalFJ
                l.Add(New DTOFaltasAlunoDirectorTurmaModulo(nomeDisciplina,
                                                   SitMatriculaNome,
                                                   totalFI,
                                                   totalFJE,
                                                   totalFJ,
                                                   totalFIE,
                                                   0,
                                                   maxFaltas,
                                                   rDisciplinasMatricula("PK_Disciplina"),
                                                   pkLinhaMatricula,
                                                   fkGrupoDisciplinar,
                                                   rDisciplinasMatricula("Pk_OfertaTurno"),
                                                   totalRecuperadasFI, totalRecuperadasFJ, False))
            Next

            ' Each addition becomes one DTO. Its maximum, line key, group and shift are passed as
            ' 0, and totalFJ goes in the second count slot, the one that receives totalFJE for
            ' regular lines.
            For Each adicao As DataRow In dtAdicaoCurricular.Rows 'Adicao Curricular 
                Dim SitMatriculaNome = hSituacoesMat(serializationService.TryGetValue(adicao("Fk_SituacaoMatricula"), 1)).Abreviatura

                Dim totalFI = 0
                Dim totalFJ = 0

                ' The three periods are summed. For example, FI1P 2, FI2P 0 and FI3P 1 give
                ' totalFI 3. A null counter makes CInt throw.
                For i = 1 To 3
                    totalFI += CInt(adicao("FI" & i & "P"))
                    totalFJ += CInt(adicao("FJ" & i & "P"))
                Next
                ' Additions have no matrix row in their query, so
                ' DaIDMatrizCurricularPelaMatricula resolves it from the matricula and subject
                ' before the recovered totals are fetched.
                Dim totalRecuperadas = estatutoAlunoService.DaTotalFaltasRecuperadasByMatricula(pkMatricula, matriculaService.DaIDMatrizCurricularPelaMatricula(pkMatricula, adicao("PK_Disciplina")))
                Dim totalRecuperadasFI As Integer = totalRecuperadas.TotalFI
                Dim totalRecuperadasFJ As Integer = totalRecuperadas.TotalFJ
                l.Add(New DTOFaltasAlunoDirectorTurmaModulo(CStr(adicao("NomeExtenso")),
                                                   SitMatriculaNome,
                                                   totalFI,
                                                   totalFJ,
                                                   0,
                                                   0,
                                                   0,
                                                   0,
                                                   adicao("PK_Disciplina"),
                                                   0,
                                                   0,
                                                   0,
                                                  totalRecuperadasFI, totalRecuperadasFJ, False))

            Next
            Return l
        End Function

        ''' <summary>
        ''' Deletes a module summary together with every joint-lesson summary that shares its
        ''' SumarioAulasConjuntas value, archiving each one first.
        ''' </summary>
        Public Sub ApagaSumarioModulos(ByVal pkSumario As Integer, ByVal utilizador As String, ByVal ip As String)
            Dim sumBase = New ProfessorSumarioModulo(pkSumario)
            Dim existeOutros As Boolean = False

            ' In VB a Nothing string compares equal to "", so a summary with no joint-lesson value
            ' is handled on its own.
            If sumBase.SumarioAulasConjuntas <> "" Then
                existeOutros = True
            End If

            Dim FaltasService As New FaltasService()
            Dim sumariosBase = New DALENSINOBASICO.ProfessorSumarioModuloCollection()

            If existeOutros Then
                ' The loaded group also contains the base summary, because it carries the same
                ' value.
                sumariosBase = DALENSINOBASICO.DB.Select().From(ProfessorSumarioModulo.Schema).Where(ProfessorSumarioModulo.Columns.SumarioAulasConjuntas).IsEqualTo(sumBase.SumarioAulasConjuntas).ExecuteAsCollection(Of ProfessorSumarioModuloCollection)()
            Else
                sumariosBase.Add(sumBase)
            End If

            Dim idsSumario As List(Of Integer) = New List(Of Integer)
            Dim sumarios = New SumarioApagadoModuloCollection

            Dim _LogService = New LogService(utilizador, ip)
            For Each sumario As ProfessorSumarioModulo In sumariosBase
                ' FaltasService removes each summary's absences before its archive copy is built.
                ' The keys are collected so that images and summaries can each be deleted with one
                ' IN statement.
                FaltasService.ApagaFaltaSumarioModulo(sumario.Pk_ProfessorSumario)
                idsSumario.Add(sumario.Pk_ProfessorSumario)
                _LogService.SetLog(Of ProfessorSumarioModulo)("0CC6D386-2336-4CAE-BAC5-57F8DF902AA9", sumario)
                Dim apagado = New SumarioApagadoModulo()
                apagado.DataGravacao = sumario.DataGravacao
                apagado.DataSumario = sumario.DataSumario
                apagado.DescricaoSumario = sumario.DescricaoSumario
                apagado.Fk_Modulo = sumario.Fk_Modulo
                apagado.Fk_ModuloQueFoiSubstituido = sumario.Fk_ModuloQueFoiSubstituido
                apagado.Fk_OfertaTurno = sumario.Fk_OfertaTurnoModulo
                apagado.Fk_OfertaTurnoModSubstituido = sumario.Fk_OfertaTurnoModuloSubstituido
                apagado.Fk_Professor = sumario.Fk_Professor
                apagado.Fk_ProfessorQueFoiSubstituido = sumario.Fk_ProfessorQueFoiSubstituido
                apagado.Fk_ProfessorSumarioModulo = sumario.Pk_ProfessorSumario
                apagado.Fk_TempoLectivoTurma = sumario.Fk_TempoLectivoTurma
                apagado.Fk_Turma = sumario.Fk_Turma
                apagado.MateriaDaDisciplina = sumario.MateriaDaModulo
                apagado.SumarioAulasConjuntas = sumario.SumarioAulasConjuntas
                apagado.HoraInicio = sumario.HoraInicio
                apagado.HoraTermo = sumario.HoraTermo
                sumarios.Add(apagado)
            Next
            ' The archive rows are saved in one batch before any delete runs, so the copies exist
            ' before the images and summaries are removed.
            sumarios.BatchSave()

            'Apagar Imagens
            GalmelioDal.DALIMAGENS.DB.Delete().From(GalmelioDal.DALIMAGENS.DocumentosSumariosModulo.Schema).Where(GalmelioDal.DALIMAGENS.DocumentosSumariosModulo.Columns.Fk_Sumario).In(idsSumario).Execute()

            'Apagar Sumario
            DALENSINOBASICO.DB.Delete().From(DALENSINOBASICO.ProfessorSumarioModulo.Schema).Where(DALENSINOBASICO.ProfessorSumarioModulo.Columns.Pk_ProfessorSumario).In(idsSumario).Execute()
        End Sub

        ''' <summary>
        ''' Saves a joint-lesson module summary across several classes. When no row carries
        ''' sum.SumarioAulasConjuntas yet, one summary is created for each (class, shift) tuple.
        ''' Otherwise every row in that group is updated with the DTO's content, and its absences
        ''' are moved to the new date and hours.
        ''' </summary>
        Public Sub GravaSumarioProfessorAulasConjuntasModulos(ByVal sum As TalroZo.DALDTOs.DTOSumarios, ByVal IdsTurmasEOfertasTurno As List(Of System.Tuple(Of Integer, Integer)), ByVal utilizador As String, ByVal ip As String)
            Dim sumariosModulosMesmoSumario = New ProfessorSumarioModuloCollection().Where(ProfessorSumarioModulo.Columns.SumarioAulasConjuntas, sum.SumarioAulasConjuntas).Load()

            ' A count of 0 is the create case. In each tuple, Item1 is the class key and Item2 the
            ' shift key. For example, tuples (12, 40) and (13, 41) create two rows with identical
            ' text, module and hours.
            If sumariosModulosMesmoSumario.Count = 0 Then
                Dim colecaoSave As ProfessorSumarioModuloCollection = New DALENSINOBASICO.ProfessorSumarioModuloCollection()

                For Each t In IdsTurmasEOfertasTurno
                    Dim nSumarioModulo = New ProfessorSumarioModulo()
                    nSumarioModulo.Fk_Professor = sum.FK_Professor
                    nSumarioModulo.DataSumario = sum.DataSumario.Date
                    nSumarioModulo.Fk_Turma = t.Item1
                    nSumarioModulo.Fk_Modulo = sum.FK_Disciplina
                    nSumarioModulo.DescricaoSumario = sum.DescricaoSumario
                    nSumarioModulo.DataGravacao = sum.DataGravacao.Date
                    nSumarioModulo.Fk_OfertaTurnoModulo = t.Item2
                    nSumarioModulo.MateriaDaModulo = sum.MateriaDaDisciplina
                    nSumarioModulo.Fk_ProfessorQueFoiSubstituido = sum.FK_ProfessorQueFoiSubstituido
                    nSumarioModulo.Fk_ModuloQueFoiSubstituido = sum.FK_DisciplinaQueFoiSubstituida
                    nSumarioModulo.Fk_OfertaTurnoModuloSubstituido = sum.FK_OfertaTurnoDiscSubstituida
                    nSumarioModulo.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
                    nSumarioModulo.HoraInicio = sum.HoraInicio
                    nSumarioModulo.HoraTermo = sum.HoraTermo

                    colecaoSave.Add(nSumarioModulo)
                Next

                colecaoSave.SaveAll(utilizador)
            Else
                Dim colecaoSave As ProfessorSumarioModuloCollection = New ProfessorSumarioModuloCollection()

                Dim FaltasService = New FaltasService()

                For Each sumario In sumariosModulosMesmoSumario

                    ' Each row is reloaded by key, so the update starts from the stored values.
                    ' Fk_Turma is not assigned, so every row keeps its own class, while all rows
                    ' receive the same shift from sum.FK_OfertaTurno.
                    Dim nSumario = New ProfessorSumarioModulo(sumario.Pk_ProfessorSumario)
                    nSumario.Fk_Professor = sum.FK_Professor
                    nSumario.DataSumario = sum.DataSumario.Date
                    nSumario.Fk_Modulo = sum.FK_Disciplina
                    nSumario.DescricaoSumario = sum.DescricaoSumario
                    nSumario.DataGravacao = sum.DataGravacao.Date
                    nSumario.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
                    nSumario.HoraInicio = sum.HoraInicio
                    nSumario.HoraTermo = sum.HoraTermo
                    ' ActualizaFaltasModulos takes the old hours and date from sumario, a separate
                    ' instance loaded before this edit, and the new ones from sum. Reading the old
                    ' values from nSumario would pass the new values twice.
                    nSumario.Fk_OfertaTurnoModulo = sum.FK_OfertaTurno

                    'Nao se apagam as faltas porque este sumario já existe. Apenas se editam as faltas
                    FaltasService.ActualizaFaltasModulos(sumario.HoraInicio, sumario.HoraTermo, sumario.DataSumario, sum.FK_OfertaTurno, sum.HoraInicio, sum.HoraTermo, sum.DataSumario, utilizador)

                    colecaoSave.Add(nSumario)
                Next

                ' All updated rows are written in one BatchSave, after every absence update in the
                ' loop has run.
                colecaoSave.BatchSave(utilizador)
            End If
        End Sub
    End Class

End Namespace
