' Aligns the lesson periods stored per class (TempoLectivoTurma rows, keyed by turma and Tempo)
' with a source of periods, either caller-supplied DTOs, a second period list for the class, or
' the school-year periods defined for a school/level. Each routine loads the existing rows first,
' matches them in memory by turma and Tempo, fills a TempoLectivoTurmaCollection, and writes it
' with a single BatchSave call whose user argument is cut to 50 characters. Caller-supplied hour
' strings pass through UtilService.ListarHora when not blank, while school-year hours are copied
' as stored. One read-only query reports whether a curriculum entry has professors on shifts above
' a given number.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.SEGURANCA
Imports TalroZo.AVALIACAO
Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

#Region "Tempos Lectivos"

    ''' <summary>
    ''' Inserts only the periods returned by DaTemposLectivosTurma with True whose Tempo is not
    ''' already among those returned with False, so existing rows are never modified here.
    ''' </summary>
    Public Sub CriaTemposLectivosNovaTurma(pkTurma As Integer, user As String)
        Dim temposCol As New TempoLectivoTurmaCollection
        Dim u As New UtilService

        Dim tempos = DaTemposLectivosTurma(pkTurma, False)

        Dim ltemposTurma = tempos.Select(Function(x) x.Tempo).ToList
        For Each t In DaTemposLectivosTurma(pkTurma, True)
            If ltemposTurma.Contains(t.Tempo) Then Continue For

            Dim newTt As New TempoLectivoTurma
            newTt.Fk_Turma = pkTurma
            newTt.Tempo = t.Tempo
            ' Blank hours stay empty strings; any other value is passed through ListarHora before
            ' being stored.
            newTt.HoraInicio = If(t.HoraInicio.Trim <> "", u.ListarHora(t.HoraInicio), "")
            newTt.HoraTermo = If(t.HoraTermo.Trim <> "", u.ListarHora(t.HoraTermo), "")
            newTt.ExecutedBy = "EnsinoBasico.TurmaServiceNovoLayout.CriaTemposLectivosNovaTurma(Integer, String)"
            temposCol.Add(newTt)
        Next

        ' Left caps the audit user at 50 characters, so longer names are cut rather than passed
        ' whole.
        temposCol.BatchSave(Left(user, 50))
    End Sub
    ''' <summary>
    ''' Upserts the given periods: a stored row with the same turma and Tempo is overwritten,
    ''' otherwise a new entity is filled.
    ''' </summary>
    Public Sub GravaTemposLectivosTurma(tempos As List(Of DTOTempoLectivoTurma), user As String)
        Dim temposCol As New TempoLectivoTurmaCollection
        Dim u As New UtilService

        ' Turma and Tempo are filtered independently, so extra pairs can come back (input turma 5
        ' tempo 1 plus turma 6 tempo 2 also fetches turma 5 tempo 2); the exact pair is matched in
        ' memory below.
        Dim temposGravados = GalmelioDal.DALENSINOBASICO.DB.Select() _
            .From(TempoLectivoTurma.Schema) _
            .Where(TempoLectivoTurma.Columns.Fk_Turma).In(tempos.Select(Function(x) x.FK_Turma)) _
            .And(TempoLectivoTurma.Columns.Tempo).In(tempos.Select(Function(x) x.Tempo)).ExecuteAsCollection(Of TempoLectivoTurmaCollection)

        For Each t In tempos
            Dim newTt As New TempoLectivoTurma
            Dim lstt = From x In temposGravados Where x.Fk_Turma = t.FK_Turma AndAlso x.Tempo = t.Tempo
            ' Reusing the loaded entity makes BatchSave act on the stored row instead of adding a
            ' second row for the same pair.
            If lstt.Count > 0 Then newTt = lstt.First
            newTt.Fk_Turma = t.FK_Turma
            newTt.Tempo = t.Tempo
            ' Trim is called directly, so the DTO hour strings must not be Nothing.
            newTt.HoraInicio = If(t.HoraInicio.Trim <> "", u.ListarHora(t.HoraInicio), "")
            newTt.HoraTermo = If(t.HoraTermo.Trim <> "", u.ListarHora(t.HoraTermo), "")
            newTt.ExecutedBy = "EnsinoBasico.TurmaServiceNovoLayout.GravaTemposLectivosTurma(DALDTOs.DTOTempoLectivoTurma, String)"
            temposCol.Add(newTt)
        Next

        temposCol.BatchSave(Left(user, 50))
    End Sub

    ''' <summary>
    ''' True when at least one professor is linked, through OfertaCurricular and OfertaTurno, to a
    ''' shift numbered above turno for this matrix entry in this class; shifts without a professor
    ''' drop out of the inner join. Example: turno 2 with a professor only on shift 3 gives True,
    ''' professors only on shifts 1 and 2 give False.
    ''' </summary>
    Public Function VerificaSeDisciplinaTemProfessorEmTurnosSuperiores(pkTurma As Integer, pkMatrizCurricular As Integer, turno As Integer) As Boolean
        ' The full result set is loaded and only its row count is used.
        Dim count As Integer = GalmelioDal.DALENSINOBASICO.DB.Select().From(MatrizCurricular.Schema).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).Where(MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(OfertaTurno.Columns.Numero).IsGreaterThan(turno).ExecuteDataSet.Tables(0).Rows.Count

        Return count > 0
    End Function

    ''' <summary>
    ''' Copies the school-year periods of a school/level onto each class of that school, level and
    ''' year found by query; class rows whose Tempo has no school-year period are left untouched.
    ''' </summary>
    Public Sub GuardaTemposLectivosParaTodasTurmasDaMesmaEscolaNivel(pkescolaagrpnivelensino As Integer, pkanolectivo As Integer, user As String)
        'busca os tempos lectivos do ano letivo da escola/nivel
        Dim lTemposAnoLectivo As AnoLectivoTempoLectivoCollection = GalmelioDal.DALIDENT.DB.Select() _
            .From(AnoLectivoTempoLectivo.Schema) _
            .Where(AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo).IsEqualTo(pkanolectivo) _
            .And(AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino) _
            .IsEqualTo(pkescolaagrpnivelensino).ExecuteAsCollection(Of AnoLectivoTempoLectivoCollection)()


        ' Both entities are loaded by key only to supply the level, school and calendar-year
        ' values used in the filters below.
        Dim escolaagrp As New EscolasAgrupamentoNivelEnsino(pkescolaagrpnivelensino)
        Dim anoLectivo As New DALIDENT.AnoLectivo(pkanolectivo)

        'busca as turmas da escola/nivel do ano letivo
        Dim lNomeAnosEscolares As NomeAnoEscolarCollection = GalmelioDal.DALIDENT.DB.Select() _
            .From(NomeAnoEscolar.Schema) _
            .Where(NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(escolaagrp.Fk_NivelEnsino) _
            .ExecuteAsCollection(Of NomeAnoEscolarCollection)

        ' Classes are matched by school, by a year name of the level and by the calendar year
        ' value Ano, not by the school-year key.
        Dim lTurmas As TurmaCollection = GalmelioDal.DALENSINOBASICO.DB.Select() _
            .From(Turma.Schema) _
            .Where(Turma.Columns.Fk_Escola).IsEqualTo(escolaagrp.Fk_EscolaAgrupamento) _
            .And(Turma.Columns.Fk_Ano).In(From x In lNomeAnosEscolares Select x.Pk_NomeAnoEscolar) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo.Ano) _
            .ExecuteAsCollection(Of TurmaCollection)

        Dim lTemposTurma As TempoLectivoTurmaCollection = GalmelioDal.DALENSINOBASICO.DB.Select() _
            .From(TempoLectivoTurma.Schema) _
            .Where(TempoLectivoTurma.Columns.Fk_Turma).In(From x In lTurmas Select x.Pk_Turma) _
            .ExecuteAsCollection(Of TempoLectivoTurmaCollection)

        'Guarda os tempos das turmas
        Dim ltemposTurmaGuardar As New TempoLectivoTurmaCollection
        For Each t In lTurmas
            'Le os temposAnoLectivo
            For Each tt In lTemposAnoLectivo.GroupBy(Function(x) x.Tempo).Select(Function(g) g.OrderBy(Function(x) x.Pk_AnoLectivoTempoLectivo).First)
                Dim ttFound As Integer = 0
                Dim lstt = lTemposTurma.Where(Function(x) x.Fk_Turma = t.Pk_Turma AndAlso x.Tempo = tt.Tempo)

                If lstt.Count > 0 Then
                    ttFound = lstt.First.Pk_TempoLectivoTurma
                End If

                ' ttFound is 0 when the class has no row for this Tempo, otherwise the key of its
                ' existing row, which is then overwritten.
                Dim newTempoTurma As New TempoLectivoTurma(ttFound)
                newTempoTurma.Tempo = tt.Tempo
                newTempoTurma.Fk_Turma = t.Pk_Turma
                newTempoTurma.HoraInicio = tt.HoraInicio
                newTempoTurma.HoraTermo = tt.HoraTermo
                newTempoTurma.ExecutedBy = "EnsinoBasico.TurmaServiceNovoLayout.GuardaTemposLectivosParaTodasTurmasDaMesmaEscolaNivel(Integer, Integer, String)"

                ltemposTurmaGuardar.Add(newTempoTurma)
            Next
        Next

        ltemposTurmaGuardar.BatchSave(Left(user, 50))
    End Sub
    ''' <summary>
    ''' Same copy, but for the supplied classes without querying them, and class periods with no
    ''' school-year match get their hours blanked instead of being left alone.
    ''' </summary>
    Public Sub GuardaTemposLectivosParaTodasTurmasDaMesmaEscolaNivel(pkescolaagrpnivelensino As Integer, pkanolectivo As Integer, user As String,
                                                                     lTurmas As List(Of DTOTurmas))
        ' Returning early keeps an empty class list from reaching the In filter and from issuing
        ' any query.
        If lTurmas Is Nothing OrElse lTurmas.Count = 0 Then Return

        'busca os tempos lectivos do ano letivo da escola/nivel
        Dim lTemposAnoLectivo As AnoLectivoTempoLectivoCollection = GalmelioDal.DALIDENT.DB.Select() _
            .From(AnoLectivoTempoLectivo.Schema) _
            .Where(AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo).IsEqualTo(pkanolectivo) _
            .And(AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino) _
            .IsEqualTo(pkescolaagrpnivelensino).ExecuteAsCollection(Of AnoLectivoTempoLectivoCollection)()

        ' Same lowest-key rule per Tempo as the other overload, held in a dictionary for direct
        ' lookup.
        Dim dictLTemposAnoLetivo = lTemposAnoLectivo.GroupBy(Function(x) x.Tempo) _
            .ToDictionary(Function(g) g.Key,
                          Function(g) g.OrderBy(Function(x) x.Pk_AnoLectivoTempoLectivo).First)

        Dim lTemposTurma As TempoLectivoTurmaCollection = GalmelioDal.DALENSINOBASICO.DB.Select() _
            .From(TempoLectivoTurma.Schema) _
            .Where(TempoLectivoTurma.Columns.Fk_Turma).In(From x In lTurmas Select x.PK_Turma) _
            .ExecuteAsCollection(Of TempoLectivoTurmaCollection)

        'Guarda os tempos das turmas
        Dim ltemposTurmaGuardar As New TempoLectivoTurmaCollection
        Dim executedBy As String = "EnsinoBasico.TurmaServiceNovoLayout.GuardaTemposLectivosParaTodasTurmasDaMesmaEscolaNivel(Integer, Integer, String)"
        For Each t In lTurmas
            'Le os temposAnoLectivo
            Dim lTemposTurmaFound = lTemposTurma.Where(Function(x) x.Fk_Turma = t.PK_Turma).ToList()

            For Each ttFound In lTemposTurmaFound
                Dim ttFoundTempo As AnoLectivoTempoLectivo = Nothing
                If dictLTemposAnoLetivo.TryGetValue(ttFound.Tempo, ttFoundTempo) Then
                    ttFound.HoraInicio = ttFoundTempo.HoraInicio
                    ttFound.HoraTermo = ttFoundTempo.HoraTermo
                Else
                    ' A class period outside the school-year set is kept with empty hours, e.g. a
                    ' class Tempo 7 when the year defines only 1 to 6.
                    ttFound.HoraInicio = ""
                    ttFound.HoraTermo = ""
                End If
                ttFound.ExecutedBy = executedBy
                ltemposTurmaGuardar.Add(ttFound)
            Next

            ' Adds a new row for each school-year period the class does not have yet.
            For Each ttFound In dictLTemposAnoLetivo.Values
                If lTemposTurmaFound.Any(Function(x) x.Tempo = ttFound.Tempo) Then
                    Continue For
                End If
                Dim newTempoTurma As New TempoLectivoTurma With {
                    .Tempo = ttFound.Tempo,
                    .Fk_Turma = t.PK_Turma,
                    .HoraInicio = ttFound.HoraInicio,
                    .HoraTermo = ttFound.HoraTermo,
                    .ExecutedBy = executedBy
                }
                ltemposTurmaGuardar.Add(newTempoTurma)
            Next
        Next

        ' Updated and new rows for all classes are written together in one batch.
        ltemposTurmaGuardar.BatchSave(Left(user, 50))
    End Sub
#End Region

End Class
End Namespace
