Imports SubSonic
Imports BriteRix.DALDTOs

Namespace DAL
''' <summary>
''' Vocational timetable cells read for TalroZo's HorarioView: one row per cell and teacher,
''' with the subject, shift, room and lesson period the cell points at.
''' </summary>
Partial Public Class HorariosService

    ''' <summary>A timetable cell of H_HorarioDatas with one of its teachers (FK_Professor 0 when it has none).</summary>
    Public Class HorarioInovarAlunos
        ''' <summary>
        ''' Key of the H_HorarioDatas row. A cell with several teachers yields one object per
        ''' teacher, and all of them share this key.
        ''' </summary>
        Public Property PKHorario As Integer
        Public Property Dia As Date
        ''' <summary>
        ''' Filled after the initializer in LeHorario with the cell's own times or its lesson
        ''' period's, as SumariosPorHoraInicioFim selects, and "" when the chosen column is null.
        ''' </summary>
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        ''' <summary>
        ''' Numero of the cell's OfertaTurno, 0 when the cell has no shift. FK_Turno below holds the
        ''' OfertaTurno key itself.
        ''' </summary>
        Public Property NumeroTurno As Integer
        Public Property FK_Professor As Integer
        Public Property FK_Turma As Integer
        Public Property FK_Disciplina As Integer
        ''' <summary>
        ''' FK_Disciplina and this come from the MatrizCurricular reached through OfertaCurricular
        ''' and DistribuicaoCurricular, and a break anywhere in that chain reads as 0.
        ''' </summary>
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_Sala As Integer
        ''' <summary>
        ''' The subject's Sigla, while Sala below is the room's Abreviatura. Both are "" when the
        ''' join finds nothing.
        ''' </summary>
        Public Property Disciplina As String
        Public Property Sala As String
        Public Property FK_Turno As Integer
        Public Property FK_OfertaCurricular As Integer
        ''' <summary>
        ''' Ano of the DistribuicaoCurricular, "" when the cell has no curricular offer.
        ''' </summary>
        Public Property Ano As String
        ''' <summary>
        ''' Key of the AnoLectivoTempoLectivo row whose Tempo equals the cell's TempoLectivo in the
        ''' query's school year, 0 when that year has no such period.
        ''' </summary>
        Public Property FK_TempoLetivo As Integer
        ''' <summary>The teacher's short name (P_Professor.NomeReduzido), "" without a teacher.</summary>
        Public Property Professor As String
        ''' <summary>The class's designation and the subject's full name.</summary>
        Public Property Turma As String
        Public Property DisciplinaExtenso As String
    End Class

    ''' <summary>
    ''' Cells of a turma between two dates (both included). With SumariosPorHoraInicioFim the times
    ''' are the cell's own; otherwise those of its lesson period in the school year.
    ''' </summary>
    Public Shared Function DaHorarioTurmaEntreDatas(pkTurma As Integer, dataInicio As Date, dataTermo As Date, anoLetivo As Integer, SumariosPorHoraInicioFim As Boolean) As List(Of HorarioInovarAlunos)
        ' Only column names and placeholders go into the SQL text, and the values are bound below.
        ' BETWEEN includes both ends, and both are bound as midnight of their day.
        Dim filtro = "hd." & HorarioData.Columns.Fk_Turma & " = @Turma AND hd." & HorarioData.Columns.Data & " BETWEEN @Inicio AND @Termo"
        ' The year is passed as the placeholder @AnoLetivo, so one year serves every row. False
        ' keeps a cell without a teacher as a single row with FK_Professor 0.
        Dim qc = ComandoHorario(filtro, "@AnoLetivo", False)
        qc.AddParameter("@Turma", pkTurma, DbType.Int32)
        qc.AddParameter("@Inicio", dataInicio.Date, DbType.DateTime)
        qc.AddParameter("@Termo", dataTermo.Date, DbType.DateTime)
        ' Required because ComandoHorario writes @AnoLetivo into its AnoLectivo join.
        qc.AddParameter("@AnoLetivo", anoLetivo, DbType.Int32)
        Return LeHorario(qc, SumariosPorHoraInicioFim)
    End Function

    ''' <summary>
    ''' The cells a teacher gives (H_HorarioProfessores) between two dates (both included), with the times as
    ''' DaHorarioTurmaEntreDatas gives them.
    ''' </summary>
    Public Shared Function DaHorarioProfessorEntreDatas(pkProfessor As Integer, dataInicio As Date, dataTermo As Date, anoLetivo As Integer, SumariosPorHoraInicioFim As Boolean) As List(Of HorarioInovarAlunos)
        Dim filtro = "hp." & HorarioProfessore.Columns.Fk_Professor & " = @Professor AND hd." & HorarioData.Columns.Data & " BETWEEN @Inicio AND @Termo"
        ' True makes the teacher join INNER. The filter already needs a matching hp row, so only
        ' this teacher's links come back, one row per link.
        Dim qc = ComandoHorario(filtro, "@AnoLetivo", True)
        qc.AddParameter("@Professor", pkProfessor, DbType.Int32)
        qc.AddParameter("@Inicio", dataInicio.Date, DbType.DateTime)
        qc.AddParameter("@Termo", dataTermo.Date, DbType.DateTime)
        qc.AddParameter("@AnoLetivo", anoLetivo, DbType.Int32)
        Return LeHorario(qc, SumariosPorHoraInicioFim)
    End Function

    ''' <summary>
    ''' Cells with the given keys; the school year of each comes from its turma. With
    ''' soProfessoresQueLeccionam only cells with a teacher are read.
    ''' </summary>
    Public Shared Function DaHorariosPelosPKs(pksHorarios As IEnumerable(Of Integer), SumariosPorHoraInicioFim As Boolean, soProfessoresQueLeccionam As Boolean) As List(Of HorarioInovarAlunos)
        ' Distinct gives each key a single parameter. An empty set returns at once, so the SQL
        ' never gets an empty IN ().
        Dim pks = pksHorarios.Distinct.ToList
        If pks.Count = 0 Then Return New List(Of HorarioInovarAlunos)
        ' Placeholders are assigned by position. For example, keys {7, 9, 7} become {7, 9}, the
        ' filter becomes IN (@Pk0, @Pk1), and the loop below binds them.
        Dim nomes = pks.Select(Function(pk, i) "@Pk" & i).ToList
        ' Here the year is the column t.AnoLectivo, so each cell's lesson period is looked up in
        ' its own class's year, and keys from different years can be mixed.
        Dim qc = ComandoHorario("hd." & HorarioData.Columns.Pk_HorarioDatas & " IN (" & String.Join(", ", nomes) & ")", "t." & Turma.Columns.AnoLectivo, soProfessoresQueLeccionam)
        For i = 0 To pks.Count - 1
            qc.AddParameter(nomes(i), pks(i), DbType.Int32)
        Next
        Return LeHorario(qc, SumariosPorHoraInicioFim)
    End Function

    ''' <summary>
    ''' As the four-argument overload, and it also stores the lesson's start and end and, for a detail
    ''' that names its teachers, rewrites the cell's H_HorarioProfessores rows to exactly those teachers.
    ''' The times are stored in both modes; SumariosPorHoraInicioFim only decides which times callers pass.
    ''' </summary>
    Public Sub CriarDisciplinaSenaoExistir(ByVal horario As DTOHorarioDatas, ByVal fkTurma As Integer, ByVal tempo As Integer, ByVal horaInicio As String, ByVal horaTermo As String, ByVal SumariosPorHoraInicioFim As Boolean, ByVal UtilizadorLOG As String)
        ' Each detail is one H_HorarioDatas row. All details share the date, class, period and
        ' times of this call, and only the shift, room and curricular offer differ.
        For Each detalheHorario As DTOHorarioDatasDetalhes In horario.DetalhesHorario
            ' A key that loads no row leaves the record new, which the IsNew checks in this class
            ' rely on, so Save inserts it.
            Dim nHorario As New HorarioData(detalheHorario.PK_HorarioDatas)
            nHorario.Data = horario.Data
            nHorario.Fk_OfertaTurno = detalheHorario.Fk_OfertaTurno
            nHorario.Fk_Sala = detalheHorario.FK_Sala
            nHorario.Fk_Turma = fkTurma
            nHorario.TempoLectivo = tempo
            nHorario.Fk_OfertaCurricular = detalheHorario.FK_OfertaCurricular
            nHorario.HoraInicio = horaInicio
            nHorario.HoraTermo = horaTermo
            ' Saved before the teacher rows so that an inserted cell already has the
            ' Pk_HorarioDatas those rows point at.
            nHorario.Save(UtilizadorLOG)

            ' Nothing leaves the cell's teachers as they are. An empty list deletes them all and
            ' adds none.
            If detalheHorario.FK_Professores Is Nothing Then Continue For
            DB.Delete().From(HorarioProfessore.Schema).Where(HorarioProfessore.Columns.Fk_HorarioDatas).IsEqualTo(nHorario.Pk_HorarioDatas).Execute()
            ' Distinct stops a teacher listed twice from getting two rows.
            For Each fkProfessor In detalheHorario.FK_Professores.Distinct
                Dim hp As New HorarioProfessore()
                hp.Fk_HorarioDatas = nHorario.Pk_HorarioDatas
                hp.Fk_Professor = fkProfessor
                hp.Save(UtilizadorLOG)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Swaps two slots of the timetable: the source cells take the target's date, lesson period, times and room,
    ''' then the target cells take the source's. A cell in both lists ends in the source slot (saved last).
    ''' </summary>
    Public Sub ChangeEvents(sourceIDs As IEnumerable(Of Integer), sourceData As Date, sourceTempo As Integer, sourceInicio As String, sourceTermo As String, sourceSala As Integer,
                            targetIDs As IEnumerable(Of Integer), targetData As Date, targetTempo As Integer, targetInicio As String, targetTermo As String, targetSala As Integer, UtilizadorLOG As String)
        MudaCelulas(sourceIDs, targetData, targetTempo, targetInicio, targetTermo, targetSala, UtilizadorLOG)
        ' The values written come from the arguments, not from the cells, so the slots the caller
        ' describes decide the result.
        MudaCelulas(targetIDs, sourceData, sourceTempo, sourceInicio, sourceTermo, sourceSala, UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Writes the given slot to each existing cell and saves each cell on its own. Keys that load
    ''' no row are skipped.
    ''' </summary>
    Private Shared Sub MudaCelulas(ids As IEnumerable(Of Integer), data As Date, tempo As Integer, inicio As String, termo As String, sala As Integer, UtilizadorLOG As String)
        For Each id In ids
            Dim celula As New HorarioData(id)
            If celula.IsNew Then Continue For
            celula.Data = data.Date
            celula.TempoLectivo = tempo
            celula.HoraInicio = inicio
            celula.HoraTermo = termo
            celula.Fk_Sala = sala
            ' The user name is cut to its first 50 characters before saving.
            celula.Save(Left(UtilizadorLOG, 50))
        Next
    End Sub

    ''' <summary>
    ''' Builds one SELECT of every cell matching filter, ordered by date and then lesson period.
    ''' Both filter and anoLetivo are pasted into the SQL as text, so callers pass only placeholders
    ''' or column expressions and bind their values as parameters.
    ''' </summary>
    Private Shared Function ComandoHorario(filtro As String, anoLetivo As String, soComProfessor As Boolean) As QueryCommand
        ' Both time pairs are selected so LeHorario can pick one. Keys go through ISNULL to 0, so
        ' LeHorario's CInt never meets DBNull, while names stay nullable and become "". The lesson
        ' period is joined on the anoLetivo year and on Tempo = TempoLectivo, and no match leaves
        ' its times null and FK_TempoLetivo 0. The inner join drops cells whose class row is
        ' missing.
        Dim sql = "SELECT hd." & HorarioData.Columns.Pk_HorarioDatas & " AS PKHorario, hd." & HorarioData.Columns.Data & " AS Dia, " &
            "hd." & HorarioData.Columns.HoraInicio & " AS HoraCelulaInicio, hd." & HorarioData.Columns.HoraTermo & " AS HoraCelulaTermo, " &
            "tl." & AnoLectivoTempoLectivo.Columns.HoraInicio & " AS HoraTempoInicio, tl." & AnoLectivoTempoLectivo.Columns.HoraTermo & " AS HoraTempoTermo, " &
            "ISNULL(tl." & AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo & ", 0) AS FK_TempoLetivo, " &
            "ISNULL(ot." & OfertaTurno.Columns.Numero & ", 0) AS NumeroTurno, ISNULL(hp." & HorarioProfessore.Columns.Fk_Professor & ", 0) AS FK_Professor, p." & Professor.Columns.NomeReduzido & " AS Professor, " &
            "hd." & HorarioData.Columns.Fk_Turma & " AS FK_Turma, ISNULL(mc." & MatrizCurricular.Columns.Fk_Disciplina & ", 0) AS FK_Disciplina, " &
            "ISNULL(mc." & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) AS FK_GrupoOpcaoDisciplinar, ISNULL(hd." & HorarioData.Columns.Fk_Sala & ", 0) AS FK_Sala, " &
            "d." & Disciplina.Columns.Sigla & " AS Disciplina, s." & Sala.Columns.Abreviatura & " AS Sala, ISNULL(hd." & HorarioData.Columns.Fk_OfertaTurno & ", 0) AS FK_Turno, " &
            "ISNULL(hd." & HorarioData.Columns.Fk_OfertaCurricular & ", 0) AS FK_OfertaCurricular, dc." & DistribuicaoCurricular.Columns.Ano & " AS Ano, " &
            "t." & Turma.Columns.Designacao & " AS Turma, d." & Disciplina.Columns.NomeExtenso & " AS DisciplinaExtenso " &
            "FROM " & Tables.HorarioData & " hd " &
            "INNER JOIN " & Tables.Turma & " t ON t." & Turma.Columns.Pk_Turma & " = hd." & HorarioData.Columns.Fk_Turma & " " &
            If(soComProfessor, "INNER", "LEFT") & " JOIN " & Tables.HorarioProfessore & " hp ON hp." & HorarioProfessore.Columns.Fk_HorarioDatas & " = hd." & HorarioData.Columns.Pk_HorarioDatas & " " &
            "LEFT JOIN " & Tables.Professor & " p ON p." & Professor.Columns.Pk_Professor & " = hp." & HorarioProfessore.Columns.Fk_Professor & " " &
            "LEFT JOIN " & Tables.OfertaTurno & " ot ON ot." & OfertaTurno.Columns.Pk_OfertaTurno & " = hd." & HorarioData.Columns.Fk_OfertaTurno & " " &
            "LEFT JOIN " & Tables.OfertaCurricular & " oc ON oc." & OfertaCurricular.Columns.Pk_OfertaCurricular & " = hd." & HorarioData.Columns.Fk_OfertaCurricular & " " &
            "LEFT JOIN " & Tables.DistribuicaoCurricular & " dc ON dc." & DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular & " = oc." & OfertaCurricular.Columns.Fk_DistribuicaoCurricular & " " &
            "LEFT JOIN " & Tables.MatrizCurricular & " mc ON mc." & MatrizCurricular.Columns.Pk_MatrizCurricular & " = dc." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " " &
            "LEFT JOIN " & Tables.Disciplina & " d ON d." & Disciplina.Columns.Pk_Disciplina & " = mc." & MatrizCurricular.Columns.Fk_Disciplina & " " &
            "LEFT JOIN " & Tables.Sala & " s ON s." & Sala.Columns.Pk_Sala & " = hd." & HorarioData.Columns.Fk_Sala & " " &
            "LEFT JOIN " & Tables.AnoLectivo & " al ON al." & AnoLectivo.Columns.Ano & " = " & anoLetivo & " " &
            "LEFT JOIN " & Tables.AnoLectivoTempoLectivo & " tl ON tl." & AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo & " = al." & AnoLectivo.Columns.Pk_AnoLectivo &
            " AND tl." & AnoLectivoTempoLectivo.Columns.Tempo & " = hd." & HorarioData.Columns.TempoLectivo & " " &
            "WHERE " & filtro & " ORDER BY hd." & HorarioData.Columns.Data & ", hd." & HorarioData.Columns.TempoLectivo
        ' Runs on the "SubSonicProvider" connection, the same provider the ActiveRecord schemas
        ' register with.
        Return New QueryCommand(sql, "SubSonicProvider")
    End Function

    ''' <summary>
    ''' Maps each row of the first result table to one object, in query order and without grouping,
    ''' so a cell with two teachers appears twice.
    ''' </summary>
    Private Shared Function LeHorario(qc As QueryCommand, SumariosPorHoraInicioFim As Boolean) As List(Of HorarioInovarAlunos)
        Dim lista As New List(Of HorarioInovarAlunos)
        For Each r As DataRow In DataService.GetDataSet(qc).Tables(0).Rows
            ' PKHorario and FK_Turma come from columns kept non-null by the inner join, and the
            ' other integers come through ISNULL, so CInt reads them directly.
            Dim h As New HorarioInovarAlunos With {
                .PKHorario = CInt(r("PKHorario")), .Dia = CDate(r("Dia")), .NumeroTurno = CInt(r("NumeroTurno")),
                .FK_Professor = CInt(r("FK_Professor")), .FK_Turma = CInt(r("FK_Turma")), .FK_Disciplina = CInt(r("FK_Disciplina")),
                .FK_GrupoOpcaoDisciplinar = CInt(r("FK_GrupoOpcaoDisciplinar")), .FK_Sala = CInt(r("FK_Sala")),
                .Disciplina = If(IsDBNull(r("Disciplina")), "", CStr(r("Disciplina"))), .Sala = If(IsDBNull(r("Sala")), "", CStr(r("Sala"))), .Professor = If(IsDBNull(r("Professor")), "", CStr(r("Professor"))),
                .FK_Turno = CInt(r("FK_Turno")), .FK_OfertaCurricular = CInt(r("FK_OfertaCurricular")),
                .Ano = If(IsDBNull(r("Ano")), "", CStr(r("Ano"))), .FK_TempoLetivo = CInt(r("FK_TempoLetivo")),
                .Turma = If(IsDBNull(r("Turma")), "", CStr(r("Turma"))),
                .DisciplinaExtenso = If(IsDBNull(r("DisciplinaExtenso")), "", CStr(r("DisciplinaExtenso")))}
            ' For example, a cell storing 08:30 to 09:20 in a period of 08:15 to 09:05 reads 08:30
            ' to 09:20 with SumariosPorHoraInicioFim and 08:15 to 09:05 without it.
            Dim inicio = If(SumariosPorHoraInicioFim, r("HoraCelulaInicio"), r("HoraTempoInicio"))
            Dim termo = If(SumariosPorHoraInicioFim, r("HoraCelulaTermo"), r("HoraTempoTermo"))
            h.HoraInicio = If(IsDBNull(inicio), "", CStr(inicio))
            h.HoraTermo = If(IsDBNull(termo), "", CStr(termo))
            lista.Add(h)
        Next
        Return lista
    End Function

End Class
End Namespace
