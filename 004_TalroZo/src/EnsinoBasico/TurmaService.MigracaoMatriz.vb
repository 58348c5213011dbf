' Migrates a class (Turma) into the next school year and maintains the curricular offer of a
' class. The migration creates the new class, copies the curricular matrix into OfertaCurricular
' and OfertaTurno rows, and then, for each active enrolment of the old class that has lines marked
' to transit, creates a new Matricula and its LinhaMatricula rows; finally it flags the old class
' as migrated. The matrix copy must run before any enrolment lines are built, because those lines
' are created from the new class's OfertaTurno rows. The remaining functions query a class's offer
' (shift numbers, enrolled students, teacher assignments, discipline count, evaluation types) or
' delete one discipline together with its dependent rows.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class TurmaService

    ''' <summary>
    ''' Does nothing unless the school grouping's list of teaching levels contains 4. Students who
    ''' already have a situation-1 enrolment in any class of the target year are skipped, so running
    ''' this again does not duplicate them. Students whose old enrolment has no line with
    ''' TransitaAno set are also skipped. The old class is flagged as migrated even when no student
    ''' was moved.
    ''' </summary>
    Public Sub MigrarTurmasNovoAnoLectivo3Ciclo(ByVal pkTurmaAntiga As Integer, ByVal pkNovoAno As Integer,
                                                ByVal nomeTurmaNova As String, ByVal pkEscolaAgrp As Integer,
                                                ByVal manterEE As Boolean, manterEASE As Boolean,
                                                ByVal user As String, ByVal ip As String)

        Dim ges As New GLOBAL_.EscolaService()
        Dim listaEnsinosEscola = ges.DaListaNiveisEnsinoEscolaAgrupamento(pkEscolaAgrp)
        If Not listaEnsinosEscola.Contains(4) Then
            Exit Sub
        End If

        Dim oTurmaVelha As New Turma(pkTurmaAntiga)

        Dim oTurmaNova As New Turma
        oTurmaNova.Fk_Escola = pkEscolaAgrp
        oTurmaNova.Fk_Ano = pkNovoAno
        ' The target year is derived from the old class, e.g. 2020 gives 2021. The later query
        ' uses this value to find students already enrolled in that year.
        oTurmaNova.AnoLectivo = oTurmaVelha.AnoLectivo + 1
        oTurmaNova.Designacao = nomeTurmaNova
        oTurmaNova.Fk_ProfessorDirectorTurma = 0
        oTurmaNova.DTDiaSemanaAtende = 0
        oTurmaNova.HoraInicioDTAtende = ""
        oTurmaNova.HoraTermoDTAtende = ""
        oTurmaNova.MigrouTurmaParaNovoAno = False
        oTurmaNova.Fk_ProfessorSecretario = 0
        ' The save has to come before the matrix copy, because the copy and every new enrolment
        ' read oTurmaNova.Pk_Turma.
        oTurmaNova.Save(UtilService.BuildBySubSonic(user, ip, 50))

        ' The copy is skipped if the target class already has offers. A class created just above
        ' has none, so here the copy always runs.
        CopiarMatrizCurricularDumaTurma(pkTurmaAntiga, oTurmaNova.Pk_Turma)

        Dim oMatriculasCursoAntigo = InovarDal.DALENSINOBASICO.DB.Select() _
                                        .From(Matricula.Schema) _
                                        .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurmaAntiga) _
                                        .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1) _
                                        .ExecuteAsCollection(Of MatriculaCollection)()

        ' With no situation-1 enrolments, the new class keeps its copied matrix but gets no
        ' students, and the old class is still marked as migrated.
        If oMatriculasCursoAntigo.Count = 0 Then
            oTurmaVelha.MigrouTurmaParaNovoAno = True
            oTurmaVelha.Save(UtilService.BuildBySubSonic(user, ip, 50))
            Exit Sub
        End If

        ' Collects every situation-1 enrolment of the same students in any class whose year equals
        ' the new class's year. The loop uses it to skip students already placed.
        Dim oMatriculasCursoNovo = InovarDal.DALENSINOBASICO.DB.Select() _
                                        .From(Matricula.Schema) _
                                        .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                        .Where(Matricula.Columns.Fk_Aluno).In(From x In oMatriculasCursoAntigo Select x.Fk_Aluno) _
                                        .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1) _
                                        .And(Turma.Columns.AnoLectivo).IsEqualTo(oTurmaNova.AnoLectivo).ExecuteAsCollection(Of MatriculaCollection)()

        ' Reads the old enrolments' lines that have TransitaAno = 1. A single such line is enough
        ' to make its enrolment transit.
        Dim oLinhasMatriculaNovas = InovarDal.DALENSINOBASICO.DB.Select() _
                                        .From(LinhaMatricula.Schema) _
                                        .Where(LinhaMatricula.Columns.Fk_Matricula).In(From x In oMatriculasCursoAntigo Select x.Pk_Matricula) _
                                        .And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(1) _
                                        .ExecuteAsCollection(Of LinhaMatriculaCollection)()


        Dim asService As New AlunoService()
        Dim util As New GLOBAL_.UtilService()
        For Each oMatricula In oMatriculasCursoAntigo

            Dim pkAluno = oMatricula.Fk_Aluno
            ' The student already has an active enrolment in the target year.
            If oMatriculasCursoNovo.Where(Function(x) x.Fk_Aluno = pkAluno).Count() > 0 Then
                Continue For
            End If

            Dim pkMatricula = oMatricula.Pk_Matricula
            Dim transitaAno As Boolean = oLinhasMatriculaNovas.Where(Function(x) x.Fk_Matricula = pkMatricula).Count() > 0

            If Not transitaAno Then Continue For

            Dim novaMatricula As New Matricula
            'todos os caampos identicos
            util.CopySubSonicTablesData(oMatricula, novaMatricula)

            ' After the field-by-field copy, these fields are overwritten for the new year. The
            ' year in class and the level both take pkNovoAno, and the guardian is reset to 0,
            ' replaced below only when manterEE is set.
            novaMatricula.Fk_Turma = oTurmaNova.Pk_Turma
            novaMatricula.Fk_AnoNaTurma = pkNovoAno
            novaMatricula.Fk_Nivel = pkNovoAno
            novaMatricula.DataMatricula = Now
            novaMatricula.Fk_EncarregadoEducacao = 0
            novaMatricula.TransitaExtenso = ""
            If Not manterEASE Then
                novaMatricula.EscalaoAse = ""
            End If

            ' The key returned by this call replaces the 0 set above. Without manterEE the new
            ' enrolment has no guardian.
            If manterEE Then
                novaMatricula.Fk_EncarregadoEducacao = asService.Get_NewPKEncEdcCopyingOtherOne(oMatricula.Fk_EncarregadoEducacao, user, ip)
            End If
            novaMatricula.Save(UtilService.BuildBySubSonic(user, ip, 50))
            ' Builds the new enrolment's lines from the new class's shifts, carrying over each
            ' discipline's situation from the old enrolment.
            MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatriculaVerificaDisciplinas(oTurmaNova.Pk_Turma, novaMatricula.Pk_Matricula, pkMatricula)
        Next

        ' VerificaExistemTurmasParaMigrar counts only classes whose flag is still 0, so after this
        ' save the old class no longer shows as pending.
        oTurmaVelha.MigrouTurmaParaNovoAno = True
        oTurmaVelha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Reads the old class's discipline list and hands it to the shared copy routine.
    ''' </summary>
    Public Sub CopiarMatrizCurricularDumaTurma(ByVal pkTurmaAntiga As Integer, ByVal pkNovaTurma As Integer)
        CopiarMatrizCurricularParaATurma(DaListaDisciplinasNovaTurma(pkTurmaAntiga), pkNovaTurma)
    End Sub

    ''' <summary>
    ''' Loads the class only to obtain its Fk_Ano, so that the course's matrix for that year is
    ''' copied.
    ''' </summary>
    Public Sub CopiarMatrizCurricularDumCursoParaTurma(ByVal pkCurso As Integer, ByVal pkTurma As Integer)
        Dim oTurma = New Turma(pkTurma)
        CopiarMatrizCurricularParaATurma(DaListaDisciplinasNovaTurma(pkCurso, oTurma.Fk_Ano), pkTurma)
    End Sub

    ''' <summary>
    ''' This is a guard, so calling it twice does not duplicate offers. If the class already has any
    ''' offer or shift ids, nothing is copied. Disciplines with a weekly load below 0.1 are ignored,
    ''' e.g. a load of 0 creates no offer.
    ''' </summary>
    Private Sub CopiarMatrizCurricularParaATurma(ByVal matriz As List(Of DTODisciplinasTurma), pkTurma As Integer)

        Dim oIDsOfertaTurnoEDisciplina As Dictionary(Of Integer, Integer) = ListarIDsOfertaTurnoEDisciplinaDaTurma(pkTurma)

        If oIDsOfertaTurnoEDisciplina.Count > 0 Then
            Exit Sub
        End If

        For Each oDiscP In matriz

            If (oDiscP.CargaHorariaSemanal < 0.1) Then
                Continue For
            End If

            ' The offer is saved first so that its generated key can be given to the shift.
            Dim newOfrCurricular As New InovarDal.DALENSINOBASICO.OfertaCurricular()

            newOfrCurricular.CargaHorariaSemanal = oDiscP.CargaHorariaSemanal
            newOfrCurricular.Fk_MatrizCurricular = oDiscP.FK_MatrizCurricular
            newOfrCurricular.Fk_Turma = pkTurma
            newOfrCurricular.MaximoFaltas = oDiscP.NumMaximoFaltas

            newOfrCurricular.Save("C7870E3A-B2A1-48E0-BC30-E079B238C060")

            ' Each copied offer gets exactly one shift, numbered 1, with summary numbering
            ' starting at 1.
            Dim newOfrTurnos As New InovarDal.DALENSINOBASICO.OfertaTurno()
            newOfrTurnos.Fk_OfertaCurricular = newOfrCurricular.Pk_OfertaCurricular
            newOfrTurnos.Numero = 1
            newOfrTurnos.NumeroInicialSumario = 1
            newOfrTurnos.Save("63C17A8C-7886-45CD-B497-F212046CCA86")
        Next
    End Sub

    ''' <summary>
    ''' For every shift of the class's offers, creates an active OfertaProfessor for the given
    ''' teacher covering a full school year. For example, AnoLectivo 2021 gives 01-09-2021 to
    ''' 31-08-2022.
    ''' </summary>
    Private Sub MigrarTurmaNovoAnoLectivoInsereTabelaOfertaProfessor(ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal AnoLectivo As Integer)

        Dim tbOfertasTurno = InovarDal.DALENSINOBASICO.DB.Select(OfertaTurno.Columns.Pk_OfertaTurno) _
         .From(OfertaCurricular.Schema) _
         .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
         .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
         .ExecuteDataSet()

        For Each oRow As DataRow In tbOfertasTurno.Tables(0).Rows
            Dim oferta As New OfertaProfessor(0)
            oferta.Fk_OfertaTurno = CInt(oRow("PK_OfertaTurno"))
            oferta.Fk_Professor = IDProfessor
            Dim dataInicio As Date
            ' CDate parses these strings with the current culture, so the culture must read them
            ' as day-month-year.
            dataInicio = CDate("01-09-" & AnoLectivo)
            Dim dataFim As Date
            dataFim = CDate("31-08-" & (AnoLectivo + 1))
            oferta.Inicio = dataInicio
            oferta.Fim = dataFim
            oferta.Activo = True
            oferta.Save()
        Next
    End Sub

    ''' <summary>
    ''' Creates one line per distinct shift of the new class. Every line gets the same situation and
    ''' transit flag, and all are written in one batch save.
    ''' </summary>
    Public Sub MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatricula(ByVal pkNovaTurma As Integer, ByVal pkMatricula As Integer, ByVal pkSituacaoMatricula As Integer, ByVal transitaAno As Boolean)

        Using dtOfertasTurno As DataTable = _
            InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno") _
            .From(OfertaCurricular.Schema) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkNovaTurma) _
            .ExecuteDataSet().Tables(0)

            Dim oLinhasColl As New LinhaMatriculaCollection
            For Each oRowOf As DataRow In dtOfertasTurno.Rows
                Dim oLinhaMatricula As New LinhaMatricula
                oLinhaMatricula.Fk_Matricula = pkMatricula
                oLinhaMatricula.Fk_OfertaTurno = DataRows.Try(oRowOf, "PK_OfertaTurno", 0)
                oLinhaMatricula.Fk_SituacaoMatricula = pkSituacaoMatricula
                oLinhaMatricula.TransitaAno = transitaAno
                oLinhasColl.Add(oLinhaMatricula)
            Next
            oLinhasColl.BatchSave()
        End Using
    End Sub

    ''' <summary>
    ''' The first query lists the new class's shifts with their discipline. The second query
    ''' collects the situations of the old enrolment's lines, limited to disciplines the new class
    ''' offers. Each new line copies the situation found for its discipline, or 1 when the old
    ''' enrolment had none. TransitaAno is always False here, so the new lines do not transit unless
    ''' changed later.
    ''' </summary>
    Public Sub MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatriculaVerificaDisciplinas(ByVal pkNovaTurma As Integer, ByVal pkMatricula As Integer, ByVal pkMatriculaAntiga As Integer)

        Dim dtOfertasTurno As DataTable = _
            InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno", MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina") _
            .From(OfertaCurricular.Schema) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkNovaTurma) _
            .ExecuteDataSet().Tables(0)

        Dim dtLinhasMatricula As DataTable = _
            InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula", MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina") _
            .From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatriculaAntiga) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).In(DataTables.Distinct(dtOfertasTurno, "Fk_Disciplina")) _
            .ExecuteDataSet().Tables(0)


        Dim oColecaoTurnos As New LinhaMatriculaCollection

        Dim util As New GLOBAL_.UtilService()

        For Each oRow As DataRow In dtOfertasTurno.Rows
            ' The filter is built by concatenating the numeric discipline id, e.g. "Fk_Disciplina
            ' = 12".
            Dim listaPorDisciplina As DataRow() = dtLinhasMatricula.Select("Fk_Disciplina = " & DataRows.Try(oRow, "Fk_Disciplina", 0))
            Dim pkSituacaoMatriculaCopy As Integer = 1
            If listaPorDisciplina.Length > 0 Then
                ' If the old enrolment has several distinct situations for one discipline, the
                ' first row returned is used. A value that cannot be read falls back to 1.
                pkSituacaoMatriculaCopy = util.TryGetValue(listaPorDisciplina(0)("Fk_SituacaoMatricula"), 1)
            End If

            Dim oLinhaMatricula As New LinhaMatricula
            oLinhaMatricula.Fk_Matricula = pkMatricula
            oLinhaMatricula.Fk_OfertaTurno = DataRows.Try(oRow, "PK_OfertaTurno", 0)
            oLinhaMatricula.Fk_SituacaoMatricula = pkSituacaoMatriculaCopy
            oLinhaMatricula.TransitaAno = False
            oColecaoTurnos.Add(oLinhaMatricula)
        Next

        oColecaoTurnos.BatchSave()
    End Sub

    ''' <summary>
    ''' Returns True when the year has any class not yet migrated. Only classes belonging to one of
    ''' the school's groupings, or to school 0, are counted.
    ''' </summary>
    Public Function VerificaExistemTurmasParaMigrar(ByVal anoLectivo As Integer, pkEscola As Integer) As Boolean

        Dim listaEscolas As New List(Of Integer)
        ' Seeding the list with 0 counts classes whose Fk_Escola is 0. It also keeps the IN list
        ' from being empty when the school has no groupings.
        listaEscolas.Add(0)

        listaEscolas.AddRange(DataTables.Distinct(
                    InovarDal.DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento) _
                    .From(EscolasAgrupamento.Schema) _
                    .Where(EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                    .ExecuteDataSet().Tables(0), EscolasAgrupamento.Columns.Pk_EscolaAgrupamento
                    ))

        Dim dtTurmas As DataTable = _
            InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma) _
            .From(Turma.Schema) _
            .Where(Turma.Columns.Fk_Escola).In(listaEscolas) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(Turma.Columns.MigrouTurmaParaNovoAno).IsEqualTo(0) _
            .ExecuteDataSet().Tables(0)
        Return dtTurmas.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Returns the distinct shift numbers of an offer as the column "Turno", in ascending order.
    ''' The joins also require the offer to belong to the given class and discipline, otherwise the
    ''' table is empty.
    ''' </summary>
    Public Function DaListaTurnosDisciplina(ByVal pkTurma As Integer, ByVal pkOfertaCurricular As Integer, ByVal pkDisciplina As Integer) As DataTable
        Return _
            InovarDal.DALENSINOBASICO.DB.Select( _
                    New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "Turno", SubSonic.AggregateFunction.GroupBy) _
                ) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
                .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(Disciplina.Columns.Pk_Disciplina).IsEqualTo(pkDisciplina) _
                .OrderAsc(OfertaTurno.Columns.Numero) _
                .ExecuteDataSet().Tables(0)
    End Function

    ''' <summary>
    ''' True when at least one enrolment line points at the given shift number of the offer.
    ''' </summary>
    Public Function VerificaAlunosMatriculadosNoTurno(pkOfertaCurricular As Integer, turno As Integer) As Boolean

        Dim dt = InovarDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno) _
        .From(OfertaTurno.Schema) _
        .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
        .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
        .And(OfertaTurno.Columns.Numero).IsEqualTo(turno) _
        .ExecuteDataSet().Tables(0)

        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' A discipline may be removed only when no teacher assignment exists on any of its shifts.
    ''' </summary>
    Public Function VerificaPodeApagarDisciplinaDaTurma(ByVal pkOfertaCurricular As Integer) As Boolean
        Dim dt As DataTable =
        InovarDal.DALENSINOBASICO.DB.Select(OfertaProfessor.Columns.Pk_OfertaProfessor) _
            .From(OfertaProfessor.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
            .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
            .ExecuteDataSet().Tables(0)
        Return dt.Rows.Count = 0
    End Function

    ''' <summary>
    ''' Counts the class's OfertaCurricular rows, i.e. its disciplines. ApagaDisciplinaDaTurma uses
    ''' this count to refuse removing the last one.
    ''' </summary>
    Public Function DaContagemDisciplinasDaTurma(ByVal pkTurma As Integer) As Integer

        Using dtOfertaCurrBase As DataTable =
         InovarDal.DALENSINOBASICO.DB.Select() _
            .From(OfertaCurricular.Schema) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
            .ExecuteDataSet().Tables(0)

            Return dtOfertaCurrBase.Rows.Count
        End Using
    End Function


    ''' <summary>
    ''' One query loads the matrix, offer, shifts and enrolment lines. The left joins keep the offer
    ''' in the result even when it has no shifts or lines. That loaded table is also what gets
    ''' logged.
    ''' </summary>
    Public Function ApagaDisciplinaDaTurma(ByVal pkOfertaCurricular As Integer, ByVal user As String, ByVal ip As String) As Boolean

        Dim oOfCurr As New OfertaCurricular(pkOfertaCurricular)
        Dim oMatrizCurr As New MatrizCurricular(oOfCurr.Fk_MatrizCurricular)

        Dim oLogService As New LogService(user, ip)

        Using dtOfertaCurrBase As DataTable =
         InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Tables.MatrizCurricular + ".*", InovarDal.DALENSINOBASICO.Tables.OfertaCurricular + ".*", InovarDal.DALENSINOBASICO.Tables.OfertaTurno + ".*", InovarDal.DALENSINOBASICO.Tables.LinhaMatricula + ".*") _
            .From(MatrizCurricular.Schema) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .LeftOuterJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .LeftOuterJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
            .ExecuteDataSet().Tables(0)

            Dim IDsLinhaMatricula As List(Of Integer) = DataTables.Distinct(dtOfertaCurrBase, LinhaMatricula.Columns.Pk_LinhaMatricula)
            Dim IDsOfertaTurno As List(Of Integer) = DataTables.Distinct(dtOfertaCurrBase, OfertaTurno.Columns.Pk_OfertaTurno)
            Dim IDsOfertaCurricular As List(Of Integer) = DataTables.Distinct(dtOfertaCurrBase, OfertaCurricular.Columns.Pk_OfertaCurricular)
            Dim IDsMatrizCurricular As List(Of Integer) = DataTables.Distinct(dtOfertaCurrBase, MatrizCurricular.Columns.Pk_MatrizCurricular)

            'se est?o a apagar a ?ltima disciplina da turma 
            If Me.DaContagemDisciplinasDaTurma(oOfCurr.Fk_Turma) = IDsOfertaCurricular.Count Then
                ' Equal counts mean this offer is all the class has, e.g. a class with 1 offer
                ' where this offer is that 1. In that case nothing is deleted or logged.
                Return False
            End If

            ' Logging happens before any delete, with the complete loaded table attached as a
            ' snapshot.
            oLogService.DisciplinaApagada(oOfCurr.Fk_Turma, oMatrizCurr.Fk_Disciplina, oMatrizCurr.Fk_GrupoOpcaoDisciplinar)
            oLogService.SetLog("D7D2D5AB-5259-44F6-8C5A-47885ACE90A9", dtOfertaCurrBase)

            ' Deletes run from child to parent: enrolment lines, then shifts, then the offer. Any
            ' other order would remove rows that the remaining ones still reference. The
            ' MatrizCurricular rows themselves are kept; only this class's DisciplinaTurmaMISI
            ' rows for them are removed.
            If IDsLinhaMatricula.Count > 0 Then
                InovarDal.DALENSINOBASICO.DB.Delete().From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).In(IDsLinhaMatricula).Execute()
            End If
            If IDsOfertaTurno.Count > 0 Then
                InovarDal.DALENSINOBASICO.DB.Delete().From(OfertaTurno.Schema).Where(OfertaTurno.Columns.Pk_OfertaTurno).In(IDsOfertaTurno).Execute()
            End If
            If IDsOfertaCurricular.Count > 0 Then
                InovarDal.DALENSINOBASICO.DB.Delete().From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.Pk_OfertaCurricular).In(IDsOfertaCurricular).Execute()
            End If
            If IDsMatrizCurricular.Count > 0 Then
                InovarDal.DALENSINOBASICO.DB.Delete().From(DisciplinaTurmaMISI.Schema).Where(DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular).In(IDsMatrizCurricular).And(DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(oOfCurr.Fk_Turma).Execute()
            End If

            ' True when the query found the offer and its rows were deleted.
            Return IDsOfertaCurricular.Any()
        End Using
    End Function

    ''' <summary>
    ''' Returns the distinct evaluation types from the curricular distribution of the class's
    ''' matrices, leaving out type 0.
    ''' </summary>
    Function DaListaTipoAvaliacoesTurma(ByVal pkTurma As Integer) As List(Of Integer)

        Dim dt = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(DistribuicaoCurricular.Fk_TipoAvaliacaoColumn, "IDTipoAvaliacao", SubSonic.AggregateFunction.GroupBy)) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao).IsNotEqualTo(0) _
                .ExecuteDataSet().Tables(0)

        Return DataTables.Distinct(dt, "IDTipoAvaliacao")
    End Function
End Class
End Namespace
