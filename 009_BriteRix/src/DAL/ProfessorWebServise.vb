' Serves the web screens for teachers' class summaries (sumários), student absence marking,
' meeting minutes (actas), joint-class groups and teacher lookups. Reads use SubSonic query
' builders, or SubSonic-built SELECT heads with hand-written WHERE text run through
' UtilService.GetDataSet on the "SubSonicProvider" connection, and the rows become DTO lists. The
' three service fields below are shared by most methods. Deleting or saving summaries ends with
' ProfessorService.GravaNumeracaoSumarios, so numbering is recomputed after each change. Absences
' are read per student and tempo, then written back by GravaMarcacaoFaltasAlunos. Joint-class
' summaries are tied together by a GUID string stored in SumarioAulasConjuntas on every member
' summary.
Imports BriteRix.DALDTOs
Imports DTOs = BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class ProfessorWebServise

    ''' <summary>
    ''' Shared professor service: it supplies active discipline lists, student lists, summary saving
    ''' and summary renumbering to several methods below. DaAulasConjuntasIDProfessor declares its
    ''' own local instance of the same name, which hides this field inside that method.
    ''' </summary>
    Dim ServicoProfessor As New ProfessorService
    ''' <summary>
    ''' Shared course service, used mostly through VerificaDisciplinaTemTurno to decide whether a
    ''' discipline offer is split into turnos and so gets a " (T&lt;n&gt;)" suffix or a turno-aware
    ''' check.
    ''' </summary>
    Dim ServicoCurso As New CursoService
    ''' <summary>
    ''' Runs the raw SQL strings built in this class through GetDataSet, given a connection string
    ''' and the SQL text; every query assembled as text depends on it.
    ''' </summary>
    Dim ServicoUtil As New UtilService()

    Public Function DaListaDisciplinasProfessorMenuSumariosWeb(ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal SoDisciplinasProfessor As Boolean) As List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
        Dim ListaDTO As New List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
        Dim ds As New DataSet
        ' True selects only disciplines the professor actively teaches in the class. False selects
        ' the whole class curriculum, already renamed and ordered by
        ' DaListaDisciplinasTurmaMenuSumarios.
        If SoDisciplinasProfessor = True Then
            ds = ServicoProfessor.DaListaDisciplinasProfessorActivo(IDProfessor, IDTurma)
        Else
            ds = DaListaDisciplinasTurmaMenuSumarios(IDTurma)
        End If

        ' With a single row no discipline can repeat, so the "all turnos" pass is skipped. With
        ' zero rows the loop below also adds nothing.
        If ds.Tables(0).Rows.Count > 1 Then
            ' Holds the previous row's discipline id. An "all turnos" entry is queued only when
            ' the id changes, so consecutive rows of the same discipline queue it once. The
            ' starting value of 0 lets the first row always pass the check.
            Dim IDDisciplinaAnt As Integer
            IDDisciplinaAnt = 0
            Dim ListaInserir As New List(Of String)
            For Each dr As DataRow In ds.Tables(0).Rows
                If IDDisciplinaAnt <> CInt(dr("IDDisciplina")) Then
                    ' DataTable.Select counts every row of this discipline in the table. More than
                    ' one row means several turnos. Example: rows 7/T1 and 7/T2 give a count of 2
                    ' on the first row, which queues one entry; the second row is skipped because
                    ' IDDisciplinaAnt is already 7.
                    If ds.Tables(0).Select("IDDisciplina = " & CInt(dr("IDDisciplina")) & "").Length > 1 Then
                        If SoDisciplinasProfessor = True Then
                            ' Each entry is packed as "id#label#order" for the Split below. In the
                            ' professor branch the third field is a fixed 100, but the IIf on the
                            ' add step replaces it with 0.
                            ListaInserir.Add(CInt(dr("IDDisciplina")) & "#" & "<" & "Todos os Turnos" & " (" & CStr(dr("Abreviatura")) & ")>" & "#" & "100")
                        Else
                            ' In the class branch the new entry's order is the first turno row's
                            ' recomputed Ordem plus 2. Example: if B/T1 has Ordem 3, the "all
                            ' turnos" entry for B gets 5.
                            ListaInserir.Add(CInt(dr("IDDisciplina")) & "#" & "<" & "Todos os Turnos" & " (" & CStr(dr("Abreviatura")) & ")>" & "#" & (CInt(dr("Ordem")) + 2))
                        End If
                    End If
                End If
                IDDisciplinaAnt = CInt(dr("IDDisciplina"))
            Next
            Dim i As Integer
            Dim MatrizS() As String
            For i = 0 To ListaInserir.Count - 1
                ' Splits the queued text back into id, label and order. The abbreviation must not
                ' contain "#", or the label and order fields shift and CInt on the third field
                ' fails.
                MatrizS = Split(ListaInserir(i), "#")
                ' Rows.Add maps values by column position. With the class query's column order
                ' they fill IDDisciplina, IDDisciplinaIDOfertaTurno ("id#0"), Disciplina (the
                ' label), IDOfertaTurno 0, NumeroTurno 0, Ordem and Fk_Turma 0. The table's
                ' leading columns must keep this order for the values to land correctly.
                ds.Tables(0).Rows.Add(MatrizS(0), MatrizS(0) & "#0", MatrizS(1), 0, 0, IIf(SoDisciplinasProfessor = True, 0, CInt(MatrizS(2))), 0)
                ' Commits the added row at once, so the table carries no pending changes.
                ds.AcceptChanges()
            Next
        End If

        ' Every row, including the added "all turnos" rows, becomes a DTO. Their IDOfertaTurno of
        ' 0 and "#0" key tell them apart from real turnos.
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim Ordem As Integer
            Ordem = 0
            'Se não vier do professor então quer dizer que e da turma logo tem de ordenar
            If SoDisciplinasProfessor = False Then
                ' The class list carries the recomputed Ordem. The professor's list leaves it at
                ' 0, because its columns are not renumbered.
                Ordem = CInt(dr("Ordem"))
            End If
            ' CInt/CStr are applied straight to the row values, so IDDisciplina, Disciplina,
            ' IDOfertaTurno and IDDisciplinaIDOfertaTurno must be non-null in either source table.
            ListaDTO.Add(New DTODisciplinasProfessorMenuSumariosWeb(CInt(dr("IDDisciplina")), CStr(dr("Disciplina")), CInt(dr("IDOfertaTurno")), CStr(dr("IDDisciplinaIDOfertaTurno")), IDTurma, Ordem))
        Next
        If SoDisciplinasProfessor = False Then
            ' Only the class list is sorted. Without the sort, the "all turnos" rows added after
            ' the query would stay at the end of the menu.
            ListaDTO.Sort(New ComparadorDTODisciplinasTurmaMenuSumario)
        End If
        Return ListaDTO
    End Function

    'Vai buscar todas as disciplinas da turma com cada disciplna em linha (Ou seja ver Estrutura Curricular)
    Private Function DaListaDisciplinasTurmaMenuSumarios(ByVal IDTurma As Integer) As DataSet
        ' Returns one row per discipline/turno pairing in the class, then rewrites each row for
        ' the menu. Turno-split disciplines get a " (T<n>)" suffix. Ordem becomes a running
        ' position: 2 steps per turno row, 1 per plain row. The key column becomes
        ' "IDDisciplina#IDOfertaTurno".
        Dim ds As New DataSet
        ' Grouping on every selected column returns one row per distinct combination. Sigla is
        ' selected twice: as Abreviatura, and as a placeholder aliased IDDisciplinaIDOfertaTurno
        ' that the loop overwrites with the real key. The join starts from ProfessorTurno, so only
        ' turnos with at least one assigned professor appear, in OfertaCurricular.Ordem order.
        ds = DB.Select(New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurno", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(OfertaCurricular.OrdemColumn, "Ordem", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Disciplina.SiglaColumn, "Abreviatura", SubSonic.AggregateFunction.GroupBy)) _
                                 .From(ProfessorTurno.Schema) _
                                 .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                                 .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                 .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                 .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                 .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                 .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).OrderAsc(Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Ordem) _
                                 .ExecuteDataSet
        Dim PosicaoOrdem As Integer
        ' Running position replacing the stored Ordem. Example: A without turnos, then B/T1 and
        ' B/T2, gives Ordem 1, 3 and 5.
        PosicaoOrdem = 0
        'Agora vamos percorrer cada disciplina para mudar o desginar para que quando tenha turnos adicione a indicação. 
        'Depois vamos tbm atribuir o IDDisciplina#IDOfertaTurno
        For Each dr As DataRow In ds.Tables(0).Rows
            ' Asks the course service whether this offer is split into turnos. That decides both
            ' the name suffix and the step of 2 instead of 1.
            If ServicoCurso.VerificaDisciplinaTemTurno(CInt(dr("IDOfertaTurno"))) = True Then
                ' Example: "Matemática" on turno 2 becomes "Matemática (T2)". NumeroTurno must be
                ' non-null for CStr.
                dr("Disciplina") = CStr(dr("Disciplina")) & " " & "(T" & CStr(dr("NumeroTurno")) & ")"
                PosicaoOrdem = PosicaoOrdem + 2
            Else
                ' Plain disciplines keep their name unchanged.
                dr("Disciplina") = CStr(dr("Disciplina"))
                PosicaoOrdem = PosicaoOrdem + 1
            End If
            dr("Ordem") = PosicaoOrdem
            ' Example: discipline 12 on offer turno 340 gives the key "12#340", which the menu
            ' later splits to recover both ids.
            dr("IDDisciplinaIDOfertaTurno") = CStr(dr("IDDisciplina")) & "#" & CStr(dr("IDOfertaTurno"))
            ' Commits the rewritten values so the row is returned as unchanged.
            dr.AcceptChanges()
        Next
        Return ds
    End Function

    ''' <summary>
    ''' Lists the disciplines linked to one joint-class group row: the professor assignment of that
    ''' row, through its curricular offer down to the discipline. The group id, as text, goes into
    ''' the DTO's key field. Turno, class and order are passed as 0, because a joint summary spans
    ''' several classes.
    ''' </summary>
    Public Function DaDisciplinaParaSumarioAulasConjuntas(ByVal FKGrupoAulasConjuntas As Integer) As List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
        Dim ListaDTO As New List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
        Dim ds As New DataSet
        ds = DB.Select(New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Disciplina.SiglaColumn, "Abreviatura", SubSonic.AggregateFunction.GroupBy)) _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn, ProfessorTurno.Pk_ProfessorTurnoColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                        .Where(GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas).IsEqualTo(FKGrupoAulasConjuntas) _
                        .ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            ListaDTO.Add(New DTODisciplinasProfessorMenuSumariosWeb(CInt(dr("IDDisciplina")), CStr(dr("Disciplina")), 0, CStr(FKGrupoAulasConjuntas), 0, 0))
        Next
        Return ListaDTO
    End Function


    ''' <summary>
    ''' Answers whether a professor may write or edit a summary for a discipline in a class. False
    ''' when the professor has no active (Activo = 1) assignment to the discipline in that class, or
    ''' to the given turno when one is passed. When an existing summary id is given, the answer is
    ''' True only if that summary belongs to the same professor. A new summary (id 0) is allowed
    ''' once an assignment exists.
    ''' </summary>
    Public Function VerificaProfessorPodeFazerSumarioDisciplina(ByVal IDProfessor As Integer, ByVal IDTurma As Integer, _
                                                                ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, _
                                                                ByVal IDSumario As Integer) As Boolean
        Dim ds As New DataSet
        ' An IDOfertaTurno of 0 accepts an assignment on any turno of the discipline. Otherwise
        ' the second query adds the specific turno as a filter; the two queries are otherwise
        ' identical.
        If IDOfertaTurno = 0 Then
            ds = DB.Select(New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(ProfessorTurno.ActivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                        .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                        .ExecuteDataSet
        Else
            ds = DB.Select(New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy), _
                           New SubSonic.Aggregate(ProfessorTurno.ActivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                        .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                        .And(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(IDOfertaTurno) _
                        .ExecuteDataSet
        End If

        'Se não encontrar não tem turmas logo nem disciplinas
        If ds.Tables(0).Rows.Count = 0 Then
            ' No active assignment for this class and discipline, so neither creating nor editing
            ' is allowed.
            Return False
        End If
        'Se o professor existir no sumario então já está licenciado para o sumario
        'Caso não existe sumario logo pode fazer sumario pois está atribui a uma oferta/disciplina
        If IDSumario <> 0 Then
            Dim sumario As BriteRix.DAL.ProfessorSumario
            ' Loads the saved summary to compare its owner with the requesting professor, so one
            ' professor cannot edit another's summary through this check.
            sumario = New ProfessorSumario(IDSumario)
            If sumario.Fk_Professor = IDProfessor Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when no summary yet exists for the exact class, discipline, turno, tempo and
    ''' module distribution on that day, meaning a new one may be saved. Any existing row returns
    ''' False.
    ''' </summary>
    Public Function VerificaPodeGravarSumario(ByVal Dia As DateTime, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, ByVal IDTempoLectivo As Integer, ByVal IDDistribuicaoModulo As Integer) As Boolean
        Dim ds As New DataSet
        Dim SQL As String
        ' SubSonic builds only the SELECT...FROM part. The WHERE clause is appended as text, with
        ' integer ids concatenated directly and the day matched through UtilService.SQLDateEqual.
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario) _
                        .From(ProfessorSumario.Schema).BuildSqlStatement
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
        ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
        ProfessorSumario.Columns.Fk_OfertaTurno & " = " & IDOfertaTurno & ") AND (" & _
        ProfessorSumario.Columns.Fk_TempoLectivo & " = " & IDTempoLectivo & ") AND (" & _
        ProfessorSumario.Columns.Fk_DistribuicaoModulo & " = " & IDDistribuicaoModulo & ") AND (" & _
        UtilService.SQLDateEqual(ProfessorSumario.Columns.DataSumario, Dia) & ") "
        ' Runs the assembled text on the main SubSonic provider connection. Only the row count
        ' matters.
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same uniqueness check as the overload above, with the start and end times added as exact
    ''' text matches. The times are doubled on any single quote so the value stays inside the SQL
    ''' literal. Example: "08:30" becomes HoraInicio = '08:30'. The comparison is on the stored
    ''' text, so "8:30" would not match "08:30".
    ''' </summary>
    Public Function VerificaPodeGravarSumario(ByVal Dia As DateTime, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, ByVal IDTempoLectivo As Integer, ByVal IDDistribuicaoModulo As Integer, ByVal HoraInicio As String, ByVal HoraFim As String) As Boolean
        Dim ds As New DataSet
        Dim SQL As String
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario) _
                        .From(ProfessorSumario.Schema).BuildSqlStatement
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
        ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
        ProfessorSumario.Columns.Fk_OfertaTurno & " = " & IDOfertaTurno & ") AND (" & _
        ProfessorSumario.Columns.Fk_TempoLectivo & " = " & IDTempoLectivo & ") AND (" & _
        ProfessorSumario.Columns.Fk_DistribuicaoModulo & " = " & IDDistribuicaoModulo & ") AND (" & _
        UtilService.SQLDateEqual(ProfessorSumario.Columns.DataSumario, Dia) & ") AND (" & _
        ProfessorSumario.Columns.HoraInicio & " = '" & Replace(HoraInicio, "'", "''") & "')AND (" & _
        ProfessorSumario.Columns.HoraFim & " = '" & Replace(HoraFim, "'", "''") & "') "
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the name of a discipline that already has a summary in this class, day and tempo, or
    ''' "" when the slot is free. The same discipline on the same turno counts as taken. The same
    ''' discipline on another turno does not. A different discipline counts, unless both it and the
    ''' requested offer are split into turnos and the two turnos are not of the same student group.
    ''' When several rows conflict, the last one read decides the returned name.
    ''' </summary>
    Public Function VerificaJaExisteSumarioTurma_Disciplina_Dia_Tempo(ByVal Dia As Date, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, _
                                                                      ByVal IDTempoLectivo As Integer) As String
        Dim DisciplinaS As String = ""
        Dim ds As New DataSet
        Dim disc As Disciplina
        Dim SQL As String
        Dim ServicoTurma As New TurmaWebService
        Dim DaTurmaComTurnos As Boolean = False
        ' Turno 0 is treated as a class-wide (non-split) summary, so the turno-group exemption
        ' below never applies.
        If IDOfertaTurno = 0 Then
            DaTurmaComTurnos = False
        Else
            DaTurmaComTurnos = ServicoCurso.VerificaDisciplinaTemTurno(IDOfertaTurno)
        End If

        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.Fk_Disciplina, ProfessorSumario.Columns.Fk_OfertaTurno) _
                        .From(ProfessorSumario.Schema).BuildSqlStatement
        ' Only class, tempo and date filter the query. Discipline and turno are compared row by
        ' row below, because conflicts from other disciplines must be seen too.
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
        ProfessorSumario.Columns.Fk_TempoLectivo & " = " & IDTempoLectivo & ") AND (" & _
        UtilService.SQLDateEqual(ProfessorSumario.Columns.DataSumario, Dia.Date) & ") "
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count = 0 Then
            Return DisciplinaS
        End If
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            ' Same discipline: only an exact turno match is a conflict. Another turno of the same
            ' discipline may share the slot.
            If CInt(dr("FK_Disciplina")) = IDDisciplina Then
                If CInt(dr("FK_OfertaTurno")) = IDOfertaTurno Then
                    disc = New Disciplina(IDDisciplina)
                    DisciplinaS = disc.NomeExtenso
                End If
            Else
                If DaTurmaComTurnos Then
                    ' Reads the other summary's turno with 0 as the fallback passed to Try. A
                    ' value of 0 skips the turno-group exemption, so the other discipline counts
                    ' as a conflict.
                    Dim IDOfTur As Integer = dr.Try("FK_OfertaTurno", 0)
                    If IDOfTur <> 0 AndAlso ServicoCurso.VerificaDisciplinaTemTurno(IDOfTur) Then
                        ' Turnos of different student groups may hold lessons at the same time, so
                        ' that summary is not a conflict and the loop moves on.
                        If ServicoTurma.CheckOfertasTurnosDoMesmoGrupoAlunos(IDOfertaTurno, IDOfTur) = False Then Continue For
                    End If
                End If
                disc = New Disciplina(CInt(dr("FK_Disciplina")))
                DisciplinaS = disc.NomeExtenso
            End If
        Next
        Return DisciplinaS
    End Function
    ''' <summary>
    ''' True when the class has any summary on that day. The date is sent as "dd-MM-yyyy" and
    ''' converted with SQL Server style 105. Because this is an equality test against a DATETIME,
    ''' only rows stored with no time part match.
    ''' </summary>
    Public Function VerificaJaExisteSumarioTurma_Dia(ByVal Dia As Date, ByVal IDTurma As Integer) As Boolean
        Dim ds As New DataSet
        Dim SQL As String
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario) _
                        .From(ProfessorSumario.Schema).BuildSqlStatement
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
        ProfessorSumario.Columns.DataSumario & " = CONVERT(DATETIME,'" & Dia.ToString("dd-MM-yyyy") & "',105)) "
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when the professor has no summary of the given type (TipoSumario) for the class on that
    ''' day in SumarioDTurmaDCurso. The type text has quotes doubled. The date column is named
    ''' through ProfessorSumario.Columns, so the condition relies on SumarioDTurmaDCurso having a
    ''' column of that same name.
    ''' </summary>
    Public Function VerificaPodeGravarSumarioCargo(ByVal Dia As DateTime, ByVal IDProfessor As Integer, ByVal IDTurma As Integer, ByVal TipoSumario As String) As Boolean
        Dim ds As New DataSet
        Dim SQL As String
        SQL = DB.Select(SumarioDTurmaDCurso.Columns.Pk_SumarioDTurmaDCurso) _
                        .From(SumarioDTurmaDCurso.Schema).BuildSqlStatement
        SQL = SQL & "WHERE (" & SumarioDTurmaDCurso.Columns.Fk_Professor & " = " & IDProfessor & ") AND (" & _
        SumarioDTurmaDCurso.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
        SumarioDTurmaDCurso.Columns.TipoSumario & " = '" & Replace(TipoSumario, "'", "''") & "') AND (" & _
        ProfessorSumario.Columns.DataSumario & " = CONVERT(DATETIME,'" & Dia.ToString("dd-MM-yyyy") & "',105)) "
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the absence grid for a saved summary. It loads the summary, lists the professor's
    ''' students for its class, discipline and turno, and for each student reads the absence types
    ''' already stored for the summary's date and tempo. Each type becomes a 0/1 flag. Students with
    ''' nothing stored get id 0 and all flags 0.
    ''' </summary>
    Public Function DaListaAlunosParaFaltasSumario(ByVal IDSumario As Integer) As List(Of DTOs.DTOFaltasAlunoParaSumario)
        Dim Lista As New List(Of DTOs.DTOFaltasAlunoParaSumario)
        Dim Sumario As New ProfessorSumario(IDSumario)
        Dim ListaAluno As List(Of DTOAlunosDaDisciplinaDoProfessor) = ServicoProfessor.DaListaAlunosProfessor(Sumario.Fk_Professor, Sumario.Fk_Turma, Sumario.Fk_Disciplina, Sumario.Fk_OfertaTurno)
        For Each DTO As DTOAlunosDaDisciplinaDoProfessor In ListaAluno
            Dim IDLinhaMatriculaFalta As Integer = 0
            Dim Justificada As Integer = 0
            Dim Injustificada As Integer = 0
            Dim Material As Integer = 0
            Dim Disciplinar As Integer = 0
            Dim Pontualidade As Integer = 0

            ' The summary stores a tempo-lectivo id, but absences are stored by tempo number, so
            ' the record is loaded to read Tempo.
            Dim AnoLTempo As New AnoLectivoTempoLectivo(Sumario.Fk_TempoLectivo)
            Dim SQLL As String
            SQLL = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, TempoTipoFaltum.Columns.Fk_TipoFalta) _
                        .From(LinhaMatriculaFaltum.Schema) _
                        .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                        .BuildSqlStatement
            ' Matches absence rows by enrolment line, by day (style 105 text, exact equality) and
            ' by tempo number on the joined type table. Each absence type on the slot gives its
            ' own row.
            SQLL = SQLL & "WHERE (" & LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DTO.IDLinhaMatricula & ") AND (" & _
            LinhaMatriculaFaltum.Columns.DataFalta & " = CONVERT(DATETIME,'" & Sumario.DataSumario.ToString("dd-MM-yyyy") & "',105)) AND (" & _
            TempoTipoFaltum.Columns.Tempo & " = " & AnoLTempo.Tempo & ") "
            Dim dsL As DataSet = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLL)
            ' Several rows can exist, one per type. The flags accumulate across them, and
            ' IDLinhaMatriculaFalta keeps the last row's id, which is the same day record on every
            ' row.
            For Each drl As Data.DataRow In dsL.Tables(0).Rows
                IDLinhaMatriculaFalta = CInt(drl("Pk_LinhaMatriculaFalta"))
                ' Code map shared with GravaMarcacaoFaltasAlunos: 1 Injustificada, 2 Material, 3
                ' Disciplinar, 4 Justificada, 5 Pontualidade. Any other code leaves every flag
                ' unchanged.
                Select Case CInt(drl("Fk_TipoFalta"))
                    Case 1
                        Injustificada = 1
                    Case 2
                        Material = 1
                    Case 3
                        Disciplinar = 1
                    Case 4
                        Justificada = 1
                    Case 5
                        Pontualidade = 1
                End Select
            Next

            ' The DTO takes the flags in the order Injustificada, Justificada, Material,
            ' Disciplinar, Pontualidade, which differs from the code order above.
            Lista.Add(New DTOs.DTOFaltasAlunoParaSumario(IDLinhaMatriculaFalta, DTO.IDLinhaMatricula, DTO.FK_Aluno, _
                                                         DTO.NomeAluno, DTO.Processo, DTO.NumOrdem, Injustificada, _
                                                         Justificada, Material, Disciplinar, Pontualidade))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Same absence grid as DaListaAlunosParaFaltasSumario, but for a slot with no saved summary.
    ''' The date and tempo come from the parameters. Students come from the class/discipline list,
    ''' filtered by the training component of the given turno, instead of the professor's own
    ''' student list.
    ''' </summary>
    Public Function DaListaAlunosParaFaltasSemSumario(ByVal IDProfessor As Integer, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, ByVal IDTempoLectivo As Integer, ByVal Data As DateTime) As List(Of DTOs.DTOFaltasAlunoParaSumario)
        Dim Lista As New List(Of DTOs.DTOFaltasAlunoParaSumario)
        Dim ListaAluno As List(Of DTOAlunosDaDisciplinaDoProfessor)
        Dim servico As New CursoService
        ' Resolves the training component that owns the turno.
        ' DaListaAlunosProfessorParaDirectorTurma filters students by this component as well as by
        ' class and discipline.
        Dim ID As Integer = servico.DaIDComponenteFormacaoPelaOfertaTurno(IDOfertaTurno)
        ListaAluno = DaListaAlunosProfessorParaDirectorTurma(IDTurma, IDDisciplina, ID)
        For Each DTO As DTOAlunosDaDisciplinaDoProfessor In ListaAluno
            Dim IDLinhaMatriculaFalta As Integer = 0
            Dim Justificada As Integer = 0
            Dim Injustificada As Integer = 0
            Dim Material As Integer = 0
            Dim Disciplinar As Integer = 0
            Dim Pontualidade As Integer = 0

            ' Converts the tempo-lectivo id into the tempo number stored on absence rows.
            Dim AnoLTempo As New AnoLectivoTempoLectivo(IDTempoLectivo)
            Dim SQLL As String

            SQLL = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, TempoTipoFaltum.Columns.Fk_TipoFalta) _
                        .From(LinhaMatriculaFaltum.Schema) _
                        .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                        .BuildSqlStatement
            ' The date parameter is formatted "dd-MM-yyyy" for style 105. Only its date part
            ' reaches the query.
            SQLL = SQLL & "WHERE (" & LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DTO.IDLinhaMatricula & ") AND (" & _
            LinhaMatriculaFaltum.Columns.DataFalta & " = CONVERT(DATETIME,'" & Data.ToString("dd-MM-yyyy") & "',105)) AND (" & _
            TempoTipoFaltum.Columns.Tempo & " = " & AnoLTempo.Tempo & ") "
            Dim dsL As DataSet = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLL)
            ' Same accumulation and code map as the summary-based version. Several rows set
            ' several flags, and the last row's id is kept.
            For Each drl As DataRow In dsL.Tables(0).Rows
                IDLinhaMatriculaFalta = CInt(drl("Pk_LinhaMatriculaFalta"))
                Select Case CInt(drl("Fk_TipoFalta"))
                    Case 1
                        Injustificada = 1
                    Case 2
                        Material = 1
                    Case 3
                        Disciplinar = 1
                    Case 4
                        Justificada = 1
                    Case 5
                        Pontualidade = 1
                End Select
            Next

            Lista.Add(New DTOs.DTOFaltasAlunoParaSumario(IDLinhaMatriculaFalta, DTO.IDLinhaMatricula, DTO.FK_Aluno, _
                                                         DTO.NomeAluno, DTO.Processo, DTO.NumOrdem, Injustificada, _
                                                         Justificada, Material, Disciplinar, Pontualidade))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' For a joint-class summary, concatenates the absence grids of every summary sharing its GUID,
    ''' including this one. A summary without a GUID returns an empty list. A student enrolled under
    ''' more than one member summary appears once per summary.
    ''' </summary>
    Public Function DaListaAlunosParaFaltasSumarioAulasConjuntas(ByVal IDSumario As Integer) As List(Of DTOs.DTOFaltasAlunoParaSumario)
        Dim Lista As New List(Of DTOs.DTOFaltasAlunoParaSumario)
        Dim Sumario As New ProfessorSumario(IDSumario)
        If Trim(Sumario.SumarioAulasConjuntas) = "" Then
            'Retira se não existir id do sumario da AC
            Return Lista
        End If

        Dim ds As New DataSet

        ' One row per summary id carrying the same GUID text in SumarioAulasConjuntas.
        ds = DB.Select(New SubSonic.Aggregate(ProfessorSumario.Pk_ProfessorSumarioColumn, "IDSumario", SubSonic.AggregateFunction.GroupBy)) _
                            .From(ProfessorSumario.Schema) _
                            .Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(Sumario.SumarioAulasConjuntas) _
                            .ExecuteDataSet

        For Each dr As DataRow In ds.Tables(0).Rows
            ' The alias is "IDSumario" but it is read as "IdSumario". DataRow lookup by name falls
            ' back to a case-insensitive match, so the column is still found.
            Lista.AddRange(DaListaAlunosParaFaltasSumario(CInt(dr("IdSumario"))))
        Next
        Return Lista
    End Function


    ''' <summary>
    ''' Convenience overload: takes the date and tempo-lectivo id from the saved summary, then
    ''' delegates to the main save below.
    ''' </summary>
    Public Sub GravaMarcacaoFaltasAlunos(ByVal Lista As List(Of DTOs.DTOFaltasAlunoParaSumario), ByVal IDSumario As Integer, ByVal NomeUtilizador As String, ByVal TipoPrograma As String, ByVal UtilizadorLOG As String)
        Dim Sumario As New ProfessorSumario(IDSumario)
        GravaMarcacaoFaltasAlunos(Lista, Sumario.DataSumario, Sumario.Fk_TempoLectivo, NomeUtilizador, TipoPrograma, UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Writes the absence grid back for one date and tempo. Per student, the flags become type
    ''' codes 1-5. With no flags, the student's types on this tempo are logged, deleted, and the day
    ''' record is queued. With flags, the day record is created if missing and the types are passed
    ''' to FaltasService.ActualizaFaltaAluno. Queued day records are deleted afterwards only if no
    ''' type rows remain on any tempo.
    ''' </summary>
    Public Sub GravaMarcacaoFaltasAlunos(ByVal Lista As List(Of DTOs.DTOFaltasAlunoParaSumario), ByVal DataFalta As Date, ByVal FKTempoLetivo As Integer, ByVal NomeUtilizador As String, ByVal TipoPrograma As String, ByVal UtilizadorLOG As String)
        Dim ListaApagar As New List(Of Integer)
        Dim ServicoFalta As New FaltasService
        ' Absence types are keyed by tempo number, not by tempo-lectivo id, so the number is read
        ' once for all students.
        Dim AnoL As New AnoLectivoTempoLectivo(FKTempoLetivo)
        For Each dto As DTOs.DTOFaltasAlunoParaSumario In Lista
            Dim ListaINTTipoFaltas As New List(Of Integer)
            Dim IDLinhaMatriculaFalta As Integer = dto.PK_LinhaMatriculaFalta
            If IDLinhaMatriculaFalta = 0 Then
                ' A DTO without a day-record id may still have one stored for that student and
                ' date, for example if the grid was built before another save. Looking it up
                ' avoids creating a second record for the same day.
                IDLinhaMatriculaFalta = DaIDLinhaMatriculaFalta(dto.FK_LinhaMatricula, DataFalta.Date)
            End If
            If dto.Falta_Injustificada = 1 Then
                ListaINTTipoFaltas.Add(1)
            End If
            If dto.Falta_Material = 1 Then
                ListaINTTipoFaltas.Add(2)
            End If
            If dto.Falta_Disciplinar = 1 Then
                ListaINTTipoFaltas.Add(3)
            End If
            If dto.Falta_Justificada = 1 Then
                ListaINTTipoFaltas.Add(4)
            End If
            If dto.Falta_Pontualidade = 1 Then
                ListaINTTipoFaltas.Add(5)
            End If
            ' No flags left means the student's marks on this tempo are to be cleared. The day
            ' record itself is handled later, because other tempos may still use it.
            If ListaINTTipoFaltas.Count = 0 Then
                If IDLinhaMatriculaFalta <> 0 Then
                    Dim ds As DataSet
                    ds = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema) _
                    .Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).IsEqualTo(IDLinhaMatriculaFalta) _
                    .And(TempoTipoFaltum.Columns.Tempo).IsEqualTo(AnoL.Tempo) _
                    .ExecuteDataSet
                    For Each dr As Data.DataRow In ds.Tables(0).Rows
                        ' Each deletion is first recorded through GravaRegistoApagouFaltaAluno,
                        ' with the program name suffixed " - GRAVOU JMarcacaoFaltas". The log
                        ' entry is written before the row is gone.
                        ServicoFalta.GravaRegistoApagouFaltaAluno(IDLinhaMatriculaFalta, CInt(dr("Pk_TempoTipoFalta")), NomeUtilizador, TipoPrograma & " - GRAVOU JMarcacaoFaltas", UtilizadorLOG)
                        SubSonic.ActiveRecord(Of TempoTipoFaltum).Delete(CInt(dr("Pk_TempoTipoFalta")))
                    Next
                    ' Queued for the cleanup pass after the loop, where the record is removed only
                    ' if nothing else points to it.
                    ListaApagar.Add(IDLinhaMatriculaFalta)
                End If
            Else
                If IDLinhaMatriculaFalta = 0 Then
                    ' An id of 0 gives a new, unsaved record. Save inserts it, and the generated
                    ' key is read back on the line after.
                    Dim linha As New LinhaMatriculaFaltum(IDLinhaMatriculaFalta)
                    linha.Fk_LinhaMatricula = dto.FK_LinhaMatricula
                    linha.DataFalta = DataFalta.Date
                    linha.Save()
                    IDLinhaMatriculaFalta = linha.Pk_LinhaMatriculaFalta
                End If
                ' The service receives the complete set of codes for this tempo, so clearing one
                ' flag and setting another both go through this call.
                ServicoFalta.ActualizaFaltaAluno(IDLinhaMatriculaFalta, AnoL.Tempo, ListaINTTipoFaltas, NomeUtilizador, UtilizadorLOG)
            End If
        Next
        ' Cleanup pass: a queued day record is deleted only when no TempoTipoFaltum row of any
        ' tempo still references it. Example: clearing tempo 3 while tempo 4 still has a mark
        ' keeps the record.
        For i As Integer = 0 To ListaApagar.Count - 1

            Dim ds As New DataSet
            ds = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema) _
                                .Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).IsEqualTo(ListaApagar.Item(i)) _
                                .ExecuteDataSet
            If ds.Tables(0).Rows.Count = 0 Then
                SubSonic.ActiveRecord(Of LinhaMatriculaFaltum).Delete(ListaApagar.Item(i))
            Else
                ' A single row with a null key is treated the same as no rows.
                If ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    SubSonic.ActiveRecord(Of LinhaMatriculaFaltum).Delete(ListaApagar.Item(i))
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Finds the student's absence day record for an enrolment line and date. Returns 0 when none
    ''' exists or the key is null, and the first row's id when several match. Only the date part is
    ''' used, through the "dd-MM-yyyy"/105 conversion.
    ''' </summary>
    Public Function DaIDLinhaMatriculaFalta(ByVal IDLinhaMatricula As Integer, ByVal Data As DateTime) As Integer
        Dim ds As DataSet
        Dim SQL As String
        SQL = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta).From(LinhaMatriculaFaltum.Schema).BuildSqlStatement
        SQL = SQL & "WHERE (" & LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & IDLinhaMatricula & ") AND (" & _
        LinhaMatriculaFaltum.Columns.DataFalta & " = CONVERT(DATETIME,'" & Data.ToString("dd-MM-yyyy") & "',105)) "

        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            If ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Return 0
            Else
                Return CInt(ds.Tables(0).Rows(0)(0))
            End If
        End If
    End Function


    ''' <summary>
    ''' Deletes one summary. It archives a copy, removes the documents attached to it in the image
    ''' database, deletes the summary, then renumbers the professor's summaries for that discipline,
    ''' class and turno between the two dates. The record's keys are read before the delete, because
    ''' renumbering needs them afterwards.
    ''' </summary>
    Public Sub ApagaSumarioWeb(ByVal IDSumario As Integer, ByVal DataInicioParaNumeracao As Date, ByVal DataFimParaNumeracao As Date, ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String)

        ' Must run first: GuardaRegistoSumarioApagado reloads the summary by id to copy its
        ' fields, which is no longer possible after the delete below.
        GuardaRegistoSumarioApagado(IDSumario, IDUtilizador, TipoUtilizador, EnderecoIP)

        'Docs Sumarios
        SubSonic.ActiveRecord(Of BriteRix.DALIMAGENS.DocumentosSumariosProfissional).Delete( _
                    BriteRix.DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario, IDSumario)


        Dim FKOfertaTurno As Integer
        Dim FKDisciplina As Integer
        Dim FK_Professor As Integer
        Dim FK_Turma As Integer
        ' Keeps the owning professor, discipline, class and turno in locals before the row is
        ' deleted, so renumbering can still target the right series.
        Dim sumario As New ProfessorSumario(IDSumario)
        FK_Professor = sumario.Fk_Professor
        FKDisciplina = sumario.Fk_Disciplina
        FK_Turma = sumario.Fk_Turma
        FKOfertaTurno = sumario.Fk_OfertaTurno
        SubSonic.ActiveRecord(Of ProfessorSumario).Delete(IDSumario)
        Dim ListaOfertaTurno As New List(Of Integer)
        ListaOfertaTurno.Add(FKOfertaTurno)
        ' Renumbering covers only this one turno, over the date range given by the caller.
        ' Summaries outside the range keep their numbers.
        ServicoProfessor.GravaNumeracaoSumarios(DataInicioParaNumeracao, DataFimParaNumeracao, FK_Professor, ListaOfertaTurno, FKDisciplina, FK_Turma)
    End Sub

    ''' <summary>
    ''' Deletes every summary sharing the joint-class GUID of the given one, including itself,
    ''' through ApagaSumarioWeb. Each deletion archives, removes documents and renumbers its own
    ''' turno. A summary without a GUID leaves everything untouched.
    ''' </summary>
    Public Sub ApagaSumarioAulasConjuntasWeb(ByVal IDSumario As Integer, ByVal DataInicioParaNumeracao As Date, ByVal DataFimParaNumeracao As Date, ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String)

        Dim sumario As New ProfessorSumario(IDSumario)
        If Trim(sumario.SumarioAulasConjuntas) = "" Then
            Exit Sub
        End If

        Dim ds As New DataSet

        ds = DB.Select().From(ProfessorSumario.Schema) _
                           .Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(sumario.SumarioAulasConjuntas) _
                           .ExecuteDataSet

        For Each dr As DataRow In ds.Tables(0).Rows
            ApagaSumarioWeb((CInt(dr("PK_ProfessorSumario"))), DataInicioParaNumeracao, DataFimParaNumeracao, IDUtilizador, TipoUtilizador, EnderecoIP)
        Next

    End Sub

    ''' <summary>
    ''' Lists previous summaries of a discipline in a class for the given turnos and date range,
    ''' newest first, each with a multi-line header. The header holds date, times, summary number,
    ''' module, an optional per-module counter "(Sum.: n / load)", and the recording date. With a
    ''' professor id, numbers are recounted from the row count. Without one, the stored
    ''' NumeroSumario is shown.
    ''' </summary>
    Public Function DaListaSumariosWeb(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal ListaIDOfertaTurno As List(Of Integer), _
                                       ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOs.DTOSumariosAnteriores)
        Dim Lista As New List(Of DTOs.DTOSumariosAnteriores)
        Dim SQLTurnos As String = ""
        ' The IN list starts with -1 so it is never empty. Example: turnos [5, 9] give "(-1, 5,
        ' 9)", and an empty list gives "(-1)", which matches nothing.
        SQLTurnos = "(-1"
        Dim ds As New DataSet
        For i As Integer = 0 To ListaIDOfertaTurno.Count - 1
            SQLTurnos = SQLTurnos & ", " & ListaIDOfertaTurno.Item(i)
        Next
        SQLTurnos = SQLTurnos & ")"
        ds = New DataSet()
        Dim SQL As String
        ' The summary's own start/end times and GUID are aliased (InicioSumario, FimSumario,
        ' SumarioAulasConjuntas), so they do not clash with the tempo table's HoraInicio. Module
        ' tables are left-joined, so summaries without a module still appear.
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.DataSumario, _
                                  AnoLectivoTempoLectivo.Columns.Tempo, AnoLectivoTempoLectivo.Columns.HoraInicio, _
                                  AnoLectivoTempoLectivo.Columns.HoraTermo, ProfessorSumario.Columns.NumeroSumario, _
                                  ProfessorSumario.Columns.DescricaoSumario, ProfessorSumario.Columns.DataGravacao, _
                                  ModuloCurricular.Columns.Codigo, ProfessorSumario.Columns.Fk_DistribuicaoModulo, _
                                  ProfessorSumario.Columns.Fk_Professor, _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraInicio & " AS InicioSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraFim & " AS FimSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.SumarioAulasConjuntas & " AS SumarioAulasConjuntas ", _
                                  DistribuicaoModulo.CargaHorariaTemposColumn.QualifiedName) _
                .From(ProfessorSumario.Schema) _
                .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
                .LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                .LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                .BuildSqlStatement()

        ' Date range through UtilService.SQLIsBetween on date parts only. Turno ids go into the IN
        ' list built above.
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
        UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicio.Date, DataFim.Date) & ") AND (" & _
        ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & SQLTurnos & ") AND (" & _
        ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "
        ' A professor id of 0 means every professor's summaries for the class and discipline.
        If IDProfessor <> 0 Then
            SQL = SQL & "AND (" & ProfessorSumario.Columns.Fk_Professor & " = " & IDProfessor & ") "
        End If
        ' Newest day first, and the later tempo first within a day. The recount below depends on
        ' this order.
        SQL = SQL & "ORDER BY " & ProfessorSumario.Columns.DataSumario & " DESC, " & AnoLectivoTempoLectivo.Columns.Tempo & " DESC"


        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        Dim NumTotalSumarios As Integer = ds.Tables(0).Rows.Count
        Dim ContNumeroSumario As Integer = 0
        ' Maps each summary id to its position within its module, counted chronologically over all
        ' turnos of the list plus turno 0. That call adds 0 to the same list object passed in
        ' here.
        Dim SumariosComModulosNumeracao As Dictionary(Of Integer, Integer) = GetSumariosComNumeracaoModulos(IDDisciplina, IDTurma, ListaIDOfertaTurno)
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            Dim HeaderCabecalho As String = ""
            Dim NumeroModuloS As String = ""
            Dim sumAulasConjuntas As String = ""
            Dim NumeroTurnoS As String = ""
            ' True shows the curricular module code. False shows the module's Ordem from its
            ' distribution record, loaded per row.
            If OrdemNaturalModulos = True Then
                If dr("Codigo") Is DBNull.Value = False Then
                    NumeroModuloS = CStr(dr("Codigo"))
                End If
            Else
                Dim moduloD As New DistribuicaoModulo(dr.Try("Fk_DistribuicaoModulo", 0))
                NumeroModuloS = CStr(moduloD.Ordem)
            End If
            Dim horaInicio As String = ""
            Dim horaFim As String = ""
            Dim DataString As String = ""
            Dim NumeroSumarioSTR As String = ""
            Dim Texto As String = ""
            Dim inico As String = ""
            If dr("InicioSumario") Is DBNull.Value = False Then
                horaInicio = CStr(dr("InicioSumario"))
            End If
            If dr("FimSumario") Is DBNull.Value = False Then
                horaFim = CStr(dr("FimSumario"))
            End If
            If dr("SumarioAulasConjuntas") Is DBNull.Value = False Then
                sumAulasConjuntas = CStr(dr("SumarioAulasConjuntas"))
            End If
            ' Dates and the recording timestamp are turned into text with CStr, so their format
            ' follows the current culture.
            If dr("DataSumario") Is DBNull.Value = False Then
                DataString = CStr(dr("DataSumario"))
            End If
            If dr("DataGravacao") Is DBNull.Value = False Then
                Texto = CStr(dr("DataGravacao"))
            End If
            If dr("DescricaoSumario") Is DBNull.Value = False Then
                inico = CStr(dr("DescricaoSumario"))
            End If
            Dim CargaHorariaTempos As Integer = dr.Try("CargaHorariaTempos", 0)
            Dim IDSumarioN As Integer = dr.Try("Pk_ProfessorSumario", 0)
            Dim IDModulo As Integer = dr.Try("FK_DistribuicaoModulo", 0)
            ' Only summaries found by the counting query get the label. Example: the third summary
            ' of a module whose CargaHorariaTempos is 30 reads "(Sum.: 3 / 30)".
            If SumariosComModulosNumeracao.ContainsKey(IDSumarioN) Then
                NumeroTurnoS = "(Sum.: " & SumariosComModulosNumeracao(IDSumarioN) & " / " & CargaHorariaTempos & ")"
            End If
            If IDProfessor <> 0 Then
                ' Rows are newest first, so counting down from the total numbers them backwards.
                ' Example: 4 rows get 4, 3, 2, 1 from top to bottom.
                NumeroSumarioSTR = CStr(NumTotalSumarios - ContNumeroSumario)
                ContNumeroSumario = ContNumeroSumario + 1
            Else
                NumeroSumarioSTR = CStr(dr.Try("NumeroSumario", 0))
            End If
            HeaderCabecalho = DataString & vbCrLf & horaInicio & " - " & horaFim
            HeaderCabecalho = HeaderCabecalho & vbCrLf & "Sumário Nº : " & NumeroSumarioSTR
            HeaderCabecalho = HeaderCabecalho & vbCrLf & "Módulo : " & NumeroModuloS
            ' The counter line is added only when a real turno id was passed, because -1 is not in
            ' the list and 0 adds nothing to the sum.
            If ListaIDOfertaTurno.Sum > 0 Then HeaderCabecalho = HeaderCabecalho & vbCrLf & NumeroTurnoS
            HeaderCabecalho = HeaderCabecalho & vbCrLf & vbCrLf & Texto
            ' The description (inico), the GUID and the counter label travel as separate DTO
            ' fields besides the header.
            Lista.Add(New DTOs.DTOSumariosAnteriores(IDSumarioN, dr.Try("FK_Professor", 0), HeaderCabecalho, inico, sumAulasConjuntas, NumeroTurnoS))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Lists joint-class summaries for a professor. It finds every turno the professor has in the
    ''' same group number as the given group row, takes their summaries that carry a GUID in the
    ''' date range, and keeps one entry per GUID (the newest, given the ordering), with a header of
    ''' date, times, number, module and recording date.
    ''' </summary>
    Public Function DaListaSumariosWebAulasConjuntas(ByVal DataInicio As Date, ByVal DataFim As Date,
                                       ByVal IDDisciplina As Integer, ByVal IDGrupoAulasConjuntas As Integer, ByVal IDProfessor As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOs.DTOSumariosAnteriores)
        Dim Lista As New List(Of DTOs.DTOSumariosAnteriores)
        Dim ListaGuid As New List(Of String)
        Dim GruposAC As New GrupoAulasConjunta(IDGrupoAulasConjuntas)

        Dim ds As New DataSet

        Dim SQLTurnos As String = ""
        'Vamos chamar a para ir buscar todos os ATID dos Professores do mesmo grupo de aulas conjuntas
        SQLTurnos = "(-1"


        ' The turno lookup is itself filtered by IDProfessor, so passing 0 matches only
        ' assignments stored with professor 0, even though the later filter treats 0 as "all
        ' professors".
        ds = DB.Select(ProfessorTurno.Columns.Fk_OfertaTurno).From(GrupoAulasConjunta.Schema) _
                    .InnerJoin(ProfessorTurno.Pk_ProfessorTurnoColumn, GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn) _
                    .Where(GrupoAulasConjunta.Columns.Grupo).IsEqualTo(GruposAC.Grupo).And(ProfessorTurno.Columns.Fk_Professor) _
                    .IsEqualTo(IDProfessor) _
                    .ExecuteDataSet

        For Each dr As DataRow In ds.Tables(0).Rows
            SQLTurnos = SQLTurnos & ", " & CInt(dr("Fk_OfertaTurno"))
        Next
        SQLTurnos = SQLTurnos & ")"
        Dim SQL As String
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.DataSumario, _
                                  AnoLectivoTempoLectivo.Columns.Tempo, AnoLectivoTempoLectivo.Columns.HoraInicio, _
                                  AnoLectivoTempoLectivo.Columns.HoraTermo, ProfessorSumario.Columns.NumeroSumario, _
                                  ProfessorSumario.Columns.DescricaoSumario, ProfessorSumario.Columns.DataGravacao, _
                                  ModuloCurricular.Columns.Codigo, ProfessorSumario.Columns.Fk_DistribuicaoModulo, ProfessorSumario.Columns.Fk_Professor, _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraInicio & " AS InicioSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraFim & " AS FimSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.SumarioAulasConjuntas & " AS SumarioAulasConjuntas ") _
                            .From(ProfessorSumario.Schema) _
                            .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
                            .LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                            .LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                            .BuildSqlStatement()


        ' Dates are compared through style-105 text, inclusive at both ends. The "<> ''" condition
        ' keeps only summaries that belong to a joint group.
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
        ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) AND (" & _
        ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & SQLTurnos & ") AND (" & _
        ProfessorSumario.Columns.SumarioAulasConjuntas & " <> '') "
        If IDProfessor <> 0 Then
            SQL = SQL & "AND (" & ProfessorSumario.Columns.Fk_Professor & " = " & IDProfessor & ") "
        End If
        SQL = SQL & "ORDER BY " & ProfessorSumario.Columns.DataSumario & " DESC, " & AnoLectivoTempoLectivo.Columns.Tempo & " DESC"

        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)


        For Each dr As DataRow In ds.Tables(0).Rows
            Dim Texto As String = ""
            Dim NumeroModuloS As String = ""
            Dim GuidSumario As String = ""
            Dim Observacao As String = ""
            If dr("SumarioAulasConjuntas") Is DBNull.Value = False Then
                GuidSumario = CStr(dr("SumarioAulasConjuntas"))
            End If

            ' Member summaries of one joint lesson share the GUID. Only the first one seen, the
            ' newest by the ORDER BY, is listed.
            If ListaGuid.Contains(GuidSumario) Then
                Continue For
            End If
            ListaGuid.Add(GuidSumario)
            If OrdemNaturalModulos = True Then
                If dr("Codigo") Is DBNull.Value = False Then
                    NumeroModuloS = CStr(dr("Codigo"))
                End If
            Else
                Dim moduloD As New DistribuicaoModulo(dr.Try("Fk_DistribuicaoModulo", 0))
                NumeroModuloS = CStr(moduloD.Ordem)
            End If

            Dim horaInicio As String = ""
            Dim horaFim As String = ""
            If dr("InicioSumario") Is DBNull.Value = False Then
                horaInicio = CStr(dr("InicioSumario"))
            End If
            If dr("FimSumario") Is DBNull.Value = False Then
                horaFim = CStr(dr("FimSumario"))
            End If

            ' CStr is applied directly to DataSumario, NumeroSumario and DataGravacao, so these
            ' must be non-null. CStr of DBNull throws.
            Texto = CStr(dr("DataSumario")) & vbCrLf & horaInicio & " - " & horaFim
            Texto = Texto & vbCrLf & "Sumário Nº : " & CStr(dr("NumeroSumario"))
            Texto = Texto & vbCrLf & "Módulo : " & NumeroModuloS
            Texto = Texto & vbCrLf & vbCrLf & CStr(dr("DataGravacao"))
            Lista.Add(New DTOs.DTOSumariosAnteriores(CInt(dr("Pk_ProfessorSumario")), dr.Try("FK_Professor", 0), Texto, dr.Try(Of String)("DescricaoSumario", ""), GuidSumario, Observacao))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Same selection as DaListaSumariosWeb, oldest first, but each entry's text is a "#"-joined
    ''' record meant to be split by the caller: day#number#module#tempo#month#year#turno number.
    ''' Example: day 5, summary 12, module 2, tempo 3 on turno 1 gives
    ''' "5#12#2#3#&lt;month&gt;#&lt;year&gt;#1".
    ''' </summary>
    Public Function DaListaSumariosWebComNumeroEModulo(ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal ListaIDOfertaTurno As List(Of Integer), _
                                       ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOs.DTOSumariosAnteriores)
        Dim Lista As New List(Of DTOs.DTOSumariosAnteriores)
        Dim SQLTurnos As String = ""
        SQLTurnos = "(-1"
        For i As Integer = 0 To ListaIDOfertaTurno.Count - 1
            SQLTurnos = SQLTurnos & ", " & ListaIDOfertaTurno.Item(i)
        Next
        SQLTurnos = SQLTurnos & ")"

        Dim ds As New DataSet()
        Dim SQL As String
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.DataSumario, _
                                  AnoLectivoTempoLectivo.Columns.Tempo, AnoLectivoTempoLectivo.Columns.HoraInicio, _
                                  AnoLectivoTempoLectivo.Columns.HoraTermo, ProfessorSumario.Columns.NumeroSumario, _
                                  ProfessorSumario.Columns.DescricaoSumario, ProfessorSumario.Columns.DataGravacao, _
                                  ModuloCurricular.Columns.Codigo, ProfessorSumario.Columns.Fk_DistribuicaoModulo, ProfessorSumario.Columns.Fk_Professor, _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraInicio & " AS InicioSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraFim & " AS FimSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.SumarioAulasConjuntas & " AS SumarioAulasConjuntas ", _
                                  OfertaTurno.NumeroColumn.QualifiedName & " AS NumeroTurno ") _
                            .From(ProfessorSumario.Schema) _
                            .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
                            .LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                            .LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                            .LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                            .BuildSqlStatement()

        ' The full DateTime values go to SQLIsBetween here, not their date parts as in
        ' DaListaSumariosWeb.
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
        UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicio, DataFim) & ") AND (" & _
        ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & SQLTurnos & ") AND (" & _
        ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "
        If IDProfessor <> 0 Then
            SQL = SQL & "AND (" & ProfessorSumario.Columns.Fk_Professor & " = " & IDProfessor & ") "
        End If
        ' Ascending by day and tempo, so the caller receives summaries in chronological order.
        SQL = SQL & "ORDER BY " & ProfessorSumario.Columns.DataSumario & " ASC, " & AnoLectivoTempoLectivo.Columns.Tempo & " ASC"

        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            Dim Texto As String = ""
            Dim NumeroModuloS As String = ""
            Dim GuidSumario As String = ""
            Dim Observacao As String = ""
            If OrdemNaturalModulos = True Then
                If dr("Codigo") Is DBNull.Value = False Then
                    NumeroModuloS = CStr(dr("Codigo"))
                End If
            Else
                Dim moduloD As New DistribuicaoModulo(dr.Try("Fk_DistribuicaoModulo", 0))
                NumeroModuloS = CStr(moduloD.Ordem)
            End If

            ' A missing date falls back to the value passed to Try, so the day, month and year
            ' fields are never empty.
            Dim DataSumarioP As Date = dr.Try("DataSumario", New Date(1900, 1, 1))

            Texto = DataSumarioP.Day & "#" & dr.Try("NumeroSumario", 0) & "#" & NumeroModuloS & "#" & dr.Try("Tempo", 0) & "#" & DataSumarioP.Month & "#" & DataSumarioP.Year & "#" & dr.Try("NumeroTurno", 0)

            Lista.Add(New DTOs.DTOSumariosAnteriores(dr.Try("Pk_ProfessorSumario", 0), dr.Try("FK_Professor", 0), Texto, dr.Try(Of String)("DescricaoSumario", ""), GuidSumario, Observacao))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Lists every summary of a class in the date range, all disciplines together, ordered by tempo
    ''' only, as the existing comment below explains. The text record is the same as in
    ''' DaListaSumariosWebComNumeroEModulo, with the module code instead of a choice between code
    ''' and Ordem, and an eighth field holding FK_DistribuicaoModulo.
    ''' </summary>
    Public Function DaListaSumariosWebComTempoLetivo(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal IDTurma As Integer) As List(Of DTOs.DTOSumariosAnteriores)
        Dim Lista As New List(Of DTOs.DTOSumariosAnteriores)
        Dim ds As New DataSet
        Dim SQL As String
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.DataSumario, _
                                  AnoLectivoTempoLectivo.Columns.Tempo, AnoLectivoTempoLectivo.Columns.HoraInicio, _
                                  AnoLectivoTempoLectivo.Columns.HoraTermo, ProfessorSumario.Columns.NumeroSumario, _
                                  ProfessorSumario.Columns.DescricaoSumario, ProfessorSumario.Columns.DataGravacao, _
                                  ModuloCurricular.Columns.Codigo, ProfessorSumario.Columns.Fk_DistribuicaoModulo, ProfessorSumario.Columns.Fk_Professor, _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraInicio & " AS InicioSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.HoraFim & " AS FimSumario ", _
                                  Tables.ProfessorSumario & "." & ProfessorSumario.Columns.SumarioAulasConjuntas & " AS SumarioAulasConjuntas ", _
                                  OfertaTurno.NumeroColumn.QualifiedName & " AS NumeroTurno ") _
                            .From(ProfessorSumario.Schema) _
                            .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
                            .LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                            .LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                            .LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                            .BuildSqlStatement()

        SQL = SQL & "WHERE (" & _
        UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicio, DataFim) & ") AND (" & _
        ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "
        ''Coloquei o Tempo porque o sumario do dia deverá estar ordanado pelo tempo letivo do professor do sumario que esté em visualização
        SQL = SQL & "ORDER BY " & AnoLectivoTempoLectivo.Columns.Tempo & " ASC"

        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            Dim Texto As String = ""
            Dim GuidSumario As String = ""
            Dim Observacao As String = ""
            ' The curricular module code is used as is. An empty string is used when the summary
            ' has no module.
            Dim Codigo As String = dr.Try(Of String)("Codigo", "")
            Dim DataSumarioP As Date = dr.Try("DataSumario", New Date(1900, 1, 1))

            Texto = DataSumarioP.Day & "#" & dr.Try("NumeroSumario", 0) & "#" & Codigo & "#" & dr.Try("Tempo", 0) & "#" & DataSumarioP.Month & "#" & DataSumarioP.Year & "#" & _
            dr.Try("NumeroTurno", 0) & "#" & dr.Try("FK_distribuicaoModulo", 0)

            Lista.Add(New DTOs.DTOSumariosAnteriores(dr.Try("Pk_ProfessorSumario", 0), dr.Try("FK_Professor", 0), Texto, dr.Try(Of String)("DescricaoSumario", ""), GuidSumario, Observacao))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Creates or updates a professor's synthesis record for a student, loaded by
    ''' IDProfessorSintese, where 0 gives a new record. All link fields are overwritten each time.
    ''' Only the difficulty/strategy pair of the given period (1, 2 or 3) is written, so saving
    ''' period 2 keeps the stored texts of periods 1 and 3. Any other period number saves just the
    ''' links. Returns the record's key after saving.
    ''' </summary>
    Public Function GravaSintesesPeriodo(ByVal Periodo As Integer, ByVal IDProfessorSintese As Integer, ByVal FK_Professor As Integer, ByVal FK_Matricula As Integer,
                                         ByVal FK_LinhaMatricula As Integer, ByVal FK_Turma As Integer, ByVal FK_OfertaTurno As Integer, ByVal FK_Disciplina As Integer,
                                         ByVal Dificuldade1Periodo As String,
                                         ByVal Estrategia1Periodo As String, ByVal Dificuldade2Periodo As String, ByVal Estrategia2Periodo As String,
                                         ByVal Dificuldade3Periodo As String, ByVal Estrategia3Periodo As String, ByVal UtilizadorLOG As String) As Integer

        Dim SINTESE As New ProfessorSintese(IDProfessorSintese)
        SINTESE.Fk_Professor = FK_Professor
        SINTESE.Fk_Matricula = FK_Matricula
        SINTESE.Fk_LinhaMatricula = FK_LinhaMatricula
        SINTESE.Fk_Turma = FK_Turma
        SINTESE.Fk_OfertaTurno = FK_OfertaTurno
        SINTESE.Fk_Disciplina = FK_Disciplina
        If Periodo = 1 Then
            SINTESE.Dificuldade1Periodo = Dificuldade1Periodo
            SINTESE.Estrategia1Periodo = Estrategia1Periodo
        End If
        If Periodo = 2 Then
            SINTESE.Dificuldade2Periodo = Dificuldade2Periodo
            SINTESE.Estrategia2Periodo = Estrategia2Periodo
        End If
        If Periodo = 3 Then
            SINTESE.Dificuldade3Periodo = Dificuldade3Periodo
            SINTESE.Estrategia3Periodo = Estrategia3Periodo
        End If
        SINTESE.Save(UtilizadorLOG)
        Return SINTESE.Pk_ProfessorSintese
    End Function

    ''' <summary>
    ''' Deletes a meeting record and everything hanging off it. The deletion is logged first. The
    ''' other members and agenda items are deleted before the minute itself, and then its files in
    ''' the image database. The flag picks the course-direction tables (ActasDireccaoCurso...) or
    ''' the class team tables (EquipaPedagogicaActas...); both use the same id.
    ''' </summary>
    Public Sub ApagaActasEquipaPedagogica(ByVal IDActa As Integer, ByVal ActaDireccaoCurso As Boolean, ByVal EnderecoIP As String, ByVal Utilizador As String)
        Dim log As New LogService
        Dim txt As String
        txt = "Apagou Acta Turma com ID:" & IDActa & ""
        If ActaDireccaoCurso = True Then
            txt = "Apagou Acta Curso com ID:" & IDActa & ""
        End If
        log.SaveLog("APAGOU ACTA", EnderecoIP, txt, "", Nothing, Utilizador)
        If ActaDireccaoCurso = True Then
            SubSonic.ActiveRecord(Of ActasDireccaoCursoOutrosElemento).Delete(ActasDireccaoCursoOutrosElemento.Columns.Fk_ActaDireccaoCurso, IDActa)
            SubSonic.ActiveRecord(Of ActasDireccaoCursoOrdemTrabalho).Delete(ActasDireccaoCursoOrdemTrabalho.Columns.Fk_ActaDireccaoCurso, IDActa)
            SubSonic.ActiveRecord(Of ActasDireccaoCurso).Delete(IDActa)
            SubSonic.ActiveRecord(Of BriteRix.DALIMAGENS.FicheiroAtasDCProfissional).Delete(BriteRix.DALIMAGENS.FicheiroAtasDCProfissional.Columns.Fk_ActaDireccaoCurso, IDActa)
        Else
            SubSonic.ActiveRecord(Of EquipaPedagogicaActasOutrosElemento).Delete(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas, IDActa)
            SubSonic.ActiveRecord(Of EquipaPedagogicaActasOrdemTrabalho).Delete(EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, IDActa)
            SubSonic.ActiveRecord(Of EquipaPedagogicaActa).Delete(IDActa)
            SubSonic.ActiveRecord(Of BriteRix.DALIMAGENS.FicheiroAtasDTProfissional).Delete(BriteRix.DALIMAGENS.FicheiroAtasDTProfissional.Columns.Fk_EquipaPedagogicaActas, IDActa)
        End If

    End Sub

    ''' <summary>
    ''' Creates or updates a professor's turno assignment. PKProfessorTurno 0 creates a new one. The
    ''' offer-turno id is resolved from the curricular offer and the turno number by
    ''' MatriculaService.DaIdOfertaTurno, and the save is logged with the given user/IP text.
    ''' </summary>
    Public Sub GravaProfessorTurnoWeb(ByVal IDOfertaCurricular As Integer, ByVal PKProfessorTurno As Integer, ByVal FKProfessor As Integer, ByVal Turno As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal Activo As Boolean,
                                      ByVal LogUtilizadorIP As String)
        Dim PT As ProfessorTurno
        Dim servico As New MatriculaService()
        PT = New ProfessorTurno(PKProfessorTurno)
        PT.Fk_OfertaTurno = servico.DaIdOfertaTurno(IDOfertaCurricular, Turno)
        PT.Fk_Professor = FKProfessor
        PT.Inicio = DataInicio
        PT.Fim = DataFim
        PT.Activo = Activo
        PT.Save(LogUtilizadorIP)
    End Sub

    ''' <summary>
    ''' Lists a course's direction minutes for a school year, oldest first. An optional president id
    ''' filters them in memory after the query. Each entry is flagged blocked (null counts as
    ''' unblocked) and flagged with an image when the image database holds a file for it. Files are
    ''' fetched in one query for all listed minutes.
    ''' </summary>
    Public Function DaListaActasDireccaoCurso(ByVal IDCurso As Integer, ByVal AnoLectivo As Integer, Optional ByVal IDPresidente As Integer = 0) As List(Of DTOs.DTOActasEquipaPedagogica)
        Dim ds As DataSet
        Dim dsIMG As DataSet
        Dim Lista As New List(Of DTOs.DTOActasEquipaPedagogica)

        Dim Q As SubSonic.SqlQuery = DB.Select().From(ActasDireccaoCurso.Schema).Where(ActasDireccaoCurso.Columns.Fk_Curso).IsEqualTo(IDCurso).And(ActasDireccaoCurso.Columns.AnoLectivo).IsEqualTo(AnoLectivo)
        ds = Q.OrderAsc(ActasDireccaoCurso.Columns.Data).ExecuteDataSet()
        Dim ListaIDs As List(Of Integer) = DataTables.Distinct(ds.Tables(0), "Pk_ActaDireccaoCurso").ToList
        ' Keeps the IN clause of the file query valid when the course has no minutes. No minute
        ' has id -1, so nothing matches.
        If ListaIDs.Count = 0 Then ListaIDs.Add(-1)

        dsIMG = BriteRix.DALIMAGENS.DB.Select().From(BriteRix.DALIMAGENS.FicheiroAtasDCProfissional.Schema) _
                .Where(BriteRix.DALIMAGENS.FicheiroAtasDCProfissional.Columns.Fk_ActaDireccaoCurso) _
                .In(ListaIDs).ExecuteDataSet


        For Each dr As DataRow In ds.Tables(0).Rows
            If IDPresidente <> 0 Then
                ' Only applied when a president is given. FK_Presidente is read with CInt here, so
                ' it must be non-null on every row when filtering.
                If CInt(dr("FK_Presidente")) <> IDPresidente Then
                    Continue For
                End If
            End If
            ' The president's and secretary's names are loaded one record per row, from the
            ' identification database classes.
            Dim Presidente As New DALIDENT.Professor(dr.Try("FK_Presidente", 0))
            Dim Secretario As New DALIDENT.Professor(dr.Try("FK_Secretario", 0))
            Dim bloqueada As Boolean = False
            Dim ComImagem As Boolean = False

            If dr("ActaBloqueada") Is DBNull.Value = False Then
                bloqueada = CBool(dr("ActaBloqueada"))
            End If

            ' The file rows fetched above are searched in memory for this minute's id. One match
            ' is enough to set ComImagem.
            If dsIMG.Tables(0).Select("Fk_ActaDireccaoCurso = " & dr.Try("Pk_ActaDireccaoCurso", 0) & "").Length > 0 Then
                ComImagem = True
            End If

            Lista.Add(New DTOs.DTOActasEquipaPedagogica(dr.Try("Pk_ActaDireccaoCurso", 0), dr.Try("Data", New Date(1900, 1, 1)).ToShortDateString, dr.Try(Of String)("Hora", ""), dr.Try("FK_Presidente", 0), Presidente.Nome,
                        dr.Try("FK_Secretario", 0), Secretario.Nome, bloqueada, ComImagem))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Agenda items of one course-direction minute, in the order the query returns them.
    ''' </summary>
    Public Function DaListaActasDireccaoCursoOrdemTrabalhos(ByVal IDActa As Integer) As List(Of DTOs.DTOActasOrdemTrabalho)
        Dim Lista As New List(Of DTOs.DTOActasOrdemTrabalho)
        Dim ds As DataSet
        ds = DB.Select().From(ActasDireccaoCursoOrdemTrabalho.Schema) _
            .Where(ActasDireccaoCursoOrdemTrabalho.Columns.Fk_ActaDireccaoCurso).IsEqualTo(IDActa).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            Lista.Add(New DTOs.DTOActasOrdemTrabalho(CInt(dr("PK_ActaDireccaoCursoOrdemTrabalhos")), CStr(dr("OrdemTrabalhos"))))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Other attending members of one course-direction minute, ordered by discipline name.
    ''' Disciplina and Professor must be non-null for CStr.
    ''' </summary>
    Public Function DaListaActasDireccaoCursoOutrosElementos(ByVal IDActa As Integer) As List(Of DTOs.DTOActasOutrosElementos)
        Dim Lista As New List(Of DTOs.DTOActasOutrosElementos)
        Dim ds As DataSet
        ds = DB.Select().From(ActasDireccaoCursoOutrosElemento.Schema) _
            .Where(ActasDireccaoCursoOutrosElemento.Columns.Fk_ActaDireccaoCurso).IsEqualTo(IDActa) _
            .OrderAsc(ActasDireccaoCursoOutrosElemento.Columns.Disciplina).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            Lista.Add(New DTOs.DTOActasOutrosElementos(CInt(dr("PK_ActaDireccaoCursoOutrosElementos")), CStr(dr("Disciplina")), CStr(dr("Professor"))))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Saves a course-direction minute and its child lists. The minute is saved first, so a new
    ''' minute (IDActa 0) has its key before the children are linked. Children with a key are
    ''' updated and those with 0 are inserted. Children left out of the lists are not deleted here;
    ''' ApagaActasEquipaPedagogica deletes all children together with the minute.
    ''' </summary>
    Public Sub GravaActaEquipaPegagogica(ByVal IDActa As Integer, ByVal AnoLectivo As Integer, ByVal IDCurso As Integer, ByVal Data As Date, ByVal Hora As String, ByVal IDPresidente As Integer, ByVal IDSecretario As Integer, _
                                         ByVal TextoActa As String, ByVal Bloqueada As Boolean, ByVal ListaOrdem As List(Of DTOs.DTOActasOrdemTrabalho), _
                                         ByVal ListaOutros As List(Of DTOs.DTOActasOutrosElementos), ByVal UtilizadorLOG As String)

        Dim Acta As New ActasDireccaoCurso(IDActa)
        Acta.Fk_Curso = IDCurso
        Acta.Data = Data
        Acta.Hora = Hora
        Acta.Fk_Presidente = IDPresidente
        Acta.Fk_Secretario = IDSecretario
        Acta.Acta = TextoActa
        Acta.ActaBloqueada = Bloqueada
        Acta.AnoLectivo = AnoLectivo
        Acta.Save(UtilizadorLOG)

        For Each dto As DTOs.DTOActasOrdemTrabalho In ListaOrdem
            Dim ordemTrab As New ActasDireccaoCursoOrdemTrabalho(dto.PK_EquipaPedagogicaActasOrdemTrabalhos)
            ordemTrab.Fk_ActaDireccaoCurso = Acta.Pk_ActaDireccaoCurso
            ordemTrab.OrdemTrabalhos = dto.Descricao
            ordemTrab.Save(UtilizadorLOG)
        Next

        For Each dto As DTOs.DTOActasOutrosElementos In ListaOutros
            Dim outroElemento As New ActasDireccaoCursoOutrosElemento(dto.PK_EquipaPedagogicaActasOutrosElementos)
            outroElemento.Fk_ActaDireccaoCurso = Acta.Pk_ActaDireccaoCurso
            outroElemento.Disciplina = dto.Disciplina
            outroElemento.Professor = dto.Professor
            outroElemento.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Sets or clears the blocked flag of an existing minute. An id with no stored minute gives
    ''' IsNew and nothing is saved.
    ''' </summary>
    Public Sub BloqueiaDesbloqueiaActa(ByVal IDActa As Integer, ByVal Valor As Boolean, ByVal UtilizadorLOG As String)
        Dim Acta As New ActasDireccaoCurso(IDActa)
        If Not Acta.IsNew Then
            Acta.ActaBloqueada = Valor
            Acta.Save(UtilizadorLOG)
        End If
    End Sub

    ''' <summary>
    ''' Builds a professor's directing roles for a school year and school. Type 2 entries are "Dir.
    ''' Curso (name)", one per distinct course reached through the classes whose course the
    ''' professor directs. Type 1 entries are "Dir. Turma (...)", one per class the professor
    ''' directs, labelled by its year.
    ''' </summary>
    Public Function DaListaCargosDoProfessor(ByVal AnoLectivo As Integer, ByVal IDProfessor As Integer, ByVal IDEscola As Integer) As List(Of DTOs.DTOCargoProfessor)
        Dim Lista As New List(Of DTOs.DTOCargoProfessor)
        Dim ds As New DataSet
        Dim Lista2 As List(Of String)

        'Obtem todos os cursos diretores de turma
        'Curso 1
        Dim ListaIDTurma As New List(Of Integer)
        Dim ListaNumeroOfertaCur As New List(Of Integer)
        Dim drs As DataRow
        ds = DB.Select(New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "PK_Turma", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.NumeroOfertaCursoColumn, "NumeroOfertaCurso", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.Fk_AnoColumn, "FK_Ano", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", SubSonic.AggregateFunction.GroupBy)) _
                            .From(Turma.Schema) _
                            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                            .Where(Turma.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(IDProfessor).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                            .OrderAsc(Turma.Columns.Pk_Turma) _
                            .ExecuteDataSet
        ' Keeps only the first class (lowest Pk_Turma, given the ordering) of each
        ' NumeroOfertaCurso, so each course offer is represented once in the course lookup.
        For Each drs In ds.Tables(0).Rows
            If ListaNumeroOfertaCur.Contains(CInt(drs("NumeroOfertaCurso"))) = False Then
                ListaNumeroOfertaCur.Add(CInt(drs("NumeroOfertaCurso")))
                ListaIDTurma.Add(CInt(drs("Pk_Turma")))
            End If
        Next

        ' -1 keeps the In list non-empty when the professor directs no course.
        If ListaIDTurma.Count = 0 Then ListaIDTurma.Add(-1)
        ds = New DataSet
        ' Resolves the courses of the chosen classes through their curriculum. Several rows per
        ' course can come back (one per offer row); they are collapsed below by course id.
        ds = DB.Select(New SubSonic.Aggregate(Curso.NomeColumn, "NomeCurso", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Curso.Pk_CursoColumn, "IDCurso", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.NumeroOfertaCursoColumn, "NumeroOfertaCurso", SubSonic.AggregateFunction.GroupBy)) _
            .From(OfertaCurricular.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaIDTurma) _
            .ExecuteDataSet

        Dim ListaNomesCurso As String
        Dim IDCurso As String
        Dim NomeCurso As String
        Lista2 = New List(Of String)
        For Each dr As DataRow In ds.Tables(0).Rows
            IDCurso = CStr(dr("IDCurso"))
            ' Lista2 remembers course ids already output, so each course gives one type-2 entry,
            ' tied to the class of its first row.
            If Lista2.Contains(IDCurso) = False Then
                NomeCurso = ""
                ListaNomesCurso = ""
                ' The course name is cut before its first "(". Example: "Gestão (Nível 4)" becomes
                ' "Gestão ", with the trailing space kept. InStr is 1-based, hence the -1 passed
                ' to Mid.
                If InStr(CStr(dr("NomeCurso")), "(", CompareMethod.Text) <> 0 Then
                    NomeCurso = Mid(CStr(dr("NomeCurso")), 1, InStr(CStr(dr("NomeCurso")), "(", CompareMethod.Text) - 1)
                Else
                    NomeCurso = CStr(dr("NomeCurso"))
                End If

                Lista.Add(New DTOs.DTOCargoProfessor(CInt(dr("IDTurma")), 2, "Dir. Curso" & " " & "(" & NomeCurso & ")"))
            End If
            Lista2.Add(IDCurso)
        Next

        ds = New DataSet
        ds = DB.Select(New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAno", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.DesignacaoColumn, "NomeTurma", SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(OfertaCurricular.Fk_EscolaColumn, SubSonic.AggregateFunction.GroupBy)) _
                                 .From(Turma.Schema) _
                                 .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                 .Where(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(IDProfessor).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                 .OrderAsc(Turma.Columns.Pk_Turma) _
                                 .ExecuteDataSet

        Dim NomeC As String
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            NomeC = ""
            ' Year ids 14, 15 and 16 get the labels "1(10)", "2(11)" and "3(12)" before the class
            ' name. Any other year id leaves the label empty, but the entry is still added.
            Select Case CInt(dr("IDAno"))
                Case 14
                    NomeC = "Dir. Turma" & " " & "(" & "1" & "(10) " & CStr(dr("NomeTurma")) & ")"
                Case 15
                    NomeC = "Dir. Turma" & " " & "(" & "2" & "(11) " & CStr(dr("NomeTurma")) & ")"
                Case 16
                    NomeC = "Dir. Turma" & " " & "(" & "3" & "(12) " & CStr(dr("NomeTurma")) & ")"
            End Select
            Lista.Add(New DTOs.DTOCargoProfessor(CInt(dr("IDTurma")), 1, NomeC))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Maps professor id to name for professors with a non-inactive assignment to the discipline in
    ''' the school year, limited to offers of the given school. Names are loaded in one collection
    ''' query instead of one per row. A professor with several matching rows is written to the
    ''' dictionary more than once, and the last write stands.
    ''' </summary>
    Public Function DaListaProfessoresDisciplina(ByVal IDDisciplina As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As Dictionary(Of Integer, String)
        Dim Lista As New Dictionary(Of Integer, String)
        Dim ds As DataSet
        ds = DB.Select(ProfessorTurno.Columns.Fk_Professor, Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Escola & " AS IDEscola") _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                        .Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                        .And(ProfessorTurno.Columns.Activo).IsNotEqualTo(0) _
                        .ExecuteDataSet()

        ' Distinct professor ids from the rows, used for the single name lookup.
        Dim ListaProfs As List(Of Integer) = DataTables.Distinct(ds.Tables(0), ProfessorTurno.Columns.Fk_Professor).ToList

        Dim ColProfs = New DALIDENT.ProfessorCollection()
        ' An empty id list is replaced by {0}, so the IN clause always has a value.
        ColProfs.Where(DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, IIf(ListaProfs.Count = 0, {0}.ToList(), ListaProfs)).Load()
        Dim ListProfs = ColProfs.GetList()

        For Each dr As DataRow In ds.Tables(0).Rows
            Dim IDProfessor As Integer = dr.Try(ProfessorTurno.Columns.Fk_Professor, 0)
            Dim prof = ListProfs.Find(Function(x) x.Pk_Professor = IDProfessor)
            ' The school filter is applied here, in memory, on the aliased IDEscola column, not in
            ' the query.
            If dr.Try("IDEscola", 0) = IDEscola Then
                Lista(IDProfessor) = prof.Nome
            End If
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Maps professor id to name for every professor assigned to one offer turno, whatever their
    ''' Activo state. The "DISTINCT " prefix is passed as text in the column list, so each professor
    ''' comes back once. Names are loaded one record at a time.
    ''' </summary>
    Public Function GetListaProfessoresDisciplinaTurno(ByVal IDOfertaTurno As Integer) As Dictionary(Of Integer, String)
        Dim Lista As New Dictionary(Of Integer, String)
        Dim ds As Data.DataTable = DB.Select("DISTINCT " & ProfessorTurno.Columns.Fk_Professor).From(ProfessorTurno.Schema) _
                            .Where(ProfessorTurno.Columns.Fk_OfertaTurno).IsEqualTo(IDOfertaTurno).ExecuteDataSet.Tables(0)
        Dim NomeProfessor As String
        Dim Docente As DALIDENT.Professor
        Dim IDProfessor As Integer
        For Each dr As Data.DataRow In ds.Rows
            IDProfessor = dr.Try(Of Integer)("FK_Professor", 0)
            Docente = New DALIDENT.Professor(IDProfessor)
            NomeProfessor = Docente.Nome
            If Lista.Keys.Contains(IDProfessor) = False Then Lista.Add(IDProfessor, NomeProfessor)
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' True when the professor has an active (Activo = 1) assignment to any turno of the curricular
    ''' offer.
    ''' </summary>
    Public Function VerificaDisciplinaDoProfessor(ByVal IDProfessor As Integer, ByVal IDOfertaCurricular As Integer) As Boolean
        Dim ds As New DataSet
        ds = DB.Select(New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, SubSonic.AggregateFunction.GroupBy), _
                       New SubSonic.Aggregate(ProfessorTurno.ActivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                        .And(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                        .ExecuteDataSet

        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lists students enrolled, through their enrolment lines, in the turnos of a discipline in a
    ''' class, restricted to one training component. Name, age and process number come from an
    ''' Entidade loaded per student. Grouping keeps the turno columns, so a student enrolled in two
    ''' turnos of the discipline appears twice, once per turno number.
    ''' </summary>
    Public Function DaListaAlunosProfessorParaDirectorTurma(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer) As List(Of DTOs.DTOAlunosDaDisciplinaDoProfessor)
        Dim qry As New SubSonic.SqlQuery
        Dim ListaDTO As New List(Of DTOs.DTOAlunosDaDisciplinaDoProfessor)
        Dim ds As DataSet
        Dim ent As Entidade
        qry = DB.Select(New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(SituacaoMatricula.AbreviaturaColumn, "Situacao", SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy)) _
                         .From(OfertaTurno.Schema) _
                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                         .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                         .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                         .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                         .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn)
        ' The training-component filter matters where a discipline appears under more than one
        ' component in the same class. Only the requested one is kept.
        qry.Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(Disciplina.Columns.Pk_Disciplina).IsEqualTo(IDDisciplina) _
               .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteFormacao)
        ds = qry.ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            ent = New Entidade
            ' One Entidade load per row supplies the fields the query does not return: name, age
            ' and process number.
            ent.LoadAluno(CInt(dr("IDAluno")))
            ListaDTO.Add(New DTOs.DTOAlunosDaDisciplinaDoProfessor(CInt(dr("NumeroOrdem")), CInt(dr("IDAluno")), _
                                                                   ent.Nome, ent.Idade, _
                                                                   CStr(dr("Situacao")), ent.Processo, _
                                                                   CInt(dr("IDMatricula")), _
                                                                   CInt(dr("IDLinhaMatricula")), _
                                                                   CInt(dr("NumeroTurno"))))
        Next
        Return ListaDTO
    End Function

    Public Function DaListaAlunosProfessorDirectorTurmaSintesesGlobais(ByVal IDTurma As Integer) As List(Of DTOs.DTOAlunosDaDisciplinaDoProfessor)

        Dim servicoT As New TurmaService
        Dim servicoM As New MatriculaService
        Dim Lista As New List(Of DTOAlunosDaDisciplinaDoProfessor)
        Dim ListaAluno As List(Of DTOListaAlunosDirectorTurma) = servicoT.DaListaAlunosTurma(IDTurma)
        Dim ListaMatriculasAMTRMT As Dictionary(Of Integer, String) = servicoM.GetMatriculas_AM_TR_MT(IDTurma)
        For Each dto As DTOListaAlunosDirectorTurma In ListaAluno
            Dim Situacao As String = "X"
            If ListaMatriculasAMTRMT.ContainsKey(dto.IDMatricula) Then
                Situacao = ListaMatriculasAMTRMT(dto.IDMatricula)
            End If
            Lista.Add(New DTOAlunosDaDisciplinaDoProfessor(dto.NumOrdem, dto.FK_Aluno, _
                                                                 dto.NomeAluno, dto.Idade, _
                                                                 Situacao, dto.Processo, _
                                                                 dto.IDMatricula, _
                                                                 0, _
                                                                 1))

        Next
        Return Lista
    End Function


    ''' <summary>
    ''' Checks the timetable: True only when HorarioData has an entry for the day, tempo number,
    ''' turno, class and curricular offer. A tempo id of 0 returns False at once.
    ''' </summary>
    Public Function VerificaProfessorPodeFazerSumarioPeloHorario(ByVal Dia As String, ByVal IDTempo As Integer, ByVal IDProfessor As Integer, ByVal IDOfertaTurno As Integer, _
                                                        ByVal IDTurma As Integer, ByVal IDDisciplina As Integer) As Boolean

        ''   Caso o professor tenha turno a contar pelo hoario letivo do turno mas caso seja só disciplina 
        ''   e exista no hoario a correr o tempo em que ele esta a dar aula na disciplina !!! 
        ''   Isto permitira ingressar os dados mesmo que ele tenha hoario pois de certeza absoluta que o mesmo diz em qual a disciplina que leccionou !! 
        ''   Irá gravar com o IDOfertaTurno

        If IDTempo = 0 Then
            Return False
            ''   Na adpatacao para web deste codigo caso não retorne dados então fica logo sem poder dar sumario amaso .. neste sistema é possivel 
        End If

        Dim ds As DataSet
        Dim IDOfertaCurricular As Integer = 0
        Dim SQL As String
        Dim AnoL As New AnoLectivoTempoLectivo(IDTempo)
        Dim Ofertas As List(Of Integer)
        ' With no turno, the curricular offer is taken from the first turno returned by
        ' DaListaIDOfertaTurnoDisciplinaComTurnos for the discipline, class and professor. The
        ' query still filters Fk_OfertaTurno = 0, so only timetable entries stored without a turno
        ' match. With no turnos found, the offer stays 0.
        If IDOfertaTurno = 0 Then

            '' OfertasTurno
            Ofertas = ServicoCurso.DaListaIDOfertaTurnoDisciplinaComTurnos(IDDisciplina, IDTurma, IDProfessor)
            If Ofertas.Count > 0 Then
                Dim TB As New OfertaTurno(Ofertas(0))
                IDOfertaCurricular = TB.Fk_OfertaCurricular
            End If
        Else
            Dim TB As New OfertaTurno(IDOfertaTurno)
            IDOfertaCurricular = TB.Fk_OfertaCurricular
        End If

        SQL = ""
        SQL = "SELECT " & HorarioData.Columns.Pk_HorarioDatas & " "
        SQL = SQL & "FROM " & Tables.HorarioData & " "
        ' Dia is inserted as text and converted with style 105, so it must be given as
        ' "dd-mm-yyyy". Quotes are doubled. The tempo is matched by number, read from the tempo
        ' record.
        SQL = SQL & "WHERE (" & HorarioData.Columns.Data & " = CONVERT(DATETIME, '" & Replace(Dia, "'", "''") & "', 105)) AND (" & _
        HorarioData.Columns.TempoLectivo & " = " & AnoL.Tempo & ") AND (" & HorarioData.Columns.Fk_OfertaTurno & _
        " = " & IDOfertaTurno & ") AND (" & HorarioData.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & HorarioData.Columns.Fk_OfertaCurricular & " = " & IDOfertaCurricular & ") "
        SQL = SQL & "GROUP BY " & HorarioData.Columns.Pk_HorarioDatas & ""
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        ' A single row with a null key is treated as "not scheduled".
        If ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the tempo numbers at which the timetable schedules this class, turno and curricular
    ''' offer on the given day, one per distinct tempo through the GROUP BY. The offer is resolved
    ''' the same way as in VerificaProfessorPodeFazerSumarioPeloHorario, and Dia must again be
    ''' "dd-mm-yyyy" text. An empty list means nothing is scheduled.
    ''' </summary>
    Public Function DaListaTemposLivresSumarioPeloHorario(ByVal Dia As String, ByVal IDProfessor As Integer, ByVal IDOfertaTurno As Integer, _
                                                          ByVal IDTurma As Integer, ByVal IDDisciplina As Integer) As List(Of Integer)
        Dim Lista As New List(Of Integer)
        Dim IDOfertaCurricular As Integer = 0

        If IDOfertaTurno = 0 Then

            '' OfertasTurno
            Dim Ofertas As List(Of Integer) = ServicoCurso.DaListaIDOfertaTurnoDisciplinaComTurnos(IDDisciplina, IDTurma, IDProfessor)
            If Ofertas.Count > 0 Then
                Dim TB As New OfertaTurno(Ofertas(0))
                IDOfertaCurricular = TB.Fk_OfertaCurricular
            End If
        Else
            Dim TB As New OfertaTurno(IDOfertaTurno)
            IDOfertaCurricular = TB.Fk_OfertaCurricular
        End If

        Dim ds As DataSet
        Dim SQL As String
        SQL = ""
        SQL = "SELECT " & HorarioData.Columns.TempoLectivo & " "
        SQL = SQL & "FROM " & Tables.HorarioData & " "
        SQL = SQL & "WHERE (" & HorarioData.Columns.Data & " = CONVERT(DATETIME, '" & Replace(Dia, "'", "''") & "', 105)) AND (" & _
        HorarioData.Columns.Fk_OfertaTurno & _
        " = " & IDOfertaTurno & ") AND (" & HorarioData.Columns.Fk_OfertaCurricular & " = " & IDOfertaCurricular & ") AND (" & HorarioData.Columns.Fk_Turma & " = " & IDTurma & ") "
        SQL = SQL & "GROUP BY " & HorarioData.Columns.TempoLectivo & ""
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        For Each dr As DataRow In ds.Tables(0).Rows
            Lista.Add(CInt(dr("TempoLectivo")))
        Next
        Return Lista
    End Function


    ''' <summary>
    ''' True when more than one distinct professor is assigned to the offer turno. Grouping on the
    ''' professor column collapses repeated assignments of the same professor, and Activo is not
    ''' considered.
    ''' </summary>
    Public Function VerificaTurnoTemMaisQueUmProfessor(ByVal IDOfertaTurno As Integer) As Boolean
        Dim ds As DataSet
        ds = DB.Select(New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy)) _
                                   .From(ProfessorTurno.Schema) _
                                   .Where(ProfessorTurno.Columns.Fk_OfertaTurno).IsEqualTo(IDOfertaTurno) _
                        .ExecuteDataSet
        If ds.Tables(0).Rows.Count > 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares the highest turno number of the turno's curricular offer with how many assignment
    ''' rows belong to the professor. Example: turnos 1 and 2, with the professor assigned once to
    ''' each, gives 2 = 2 and True. Rows are counted, not distinct turnos, and Activo is ignored, so
    ''' a repeated or inactive assignment also counts. With no assignments at all, both stay 0 and
    ''' the result is True.
    ''' </summary>
    Public Function CheckProfessorDaTodosTurnos(ByVal IDOfertaTurno As Integer, ByVal IDProfessor As Integer) As Boolean
        Dim TB As New OfertaTurno(IDOfertaTurno)

        Dim IDTurno As Integer
        Dim MaxTurnos As Integer = 0
        Dim ContT As Integer = 0

        Dim ds As DataSet = DB.Select(ProfessorTurno.Fk_ProfessorColumn.QualifiedName, OfertaTurno.NumeroColumn.QualifiedName) _
                                   .From(ProfessorTurno.Schema) _
                                   .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                                   .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(TB.Fk_OfertaCurricular) _
                        .ExecuteDataSet
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            ' Reads the unqualified column name "Numero" from the OfertaTurno.Numero column
            ' selected above, with 0 as the fallback passed to Try.
            IDTurno = dr.Try("Numero", 0)
            If IDTurno > MaxTurnos Then MaxTurnos = IDTurno
            If dr.Try("FK_Professor", 0) = IDProfessor Then ContT = ContT + 1
        Next
        Return MaxTurnos = ContT
    End Function

    ''' <summary>
    ''' Distinct discipline ids for which the professor is scheduled in the recovery-exam calendar
    ''' of the school and year. The in-memory Contains check keeps each id once.
    ''' </summary>
    Public Function DaListaDisciplinasExamesEpocaRecuperacaoDoProfessor(ByVal IDProfessor As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As List(Of Integer)
        Dim ds As New DataSet()
        Dim Lista As New List(Of Integer)
        ds = DB.Select(New SubSonic.Aggregate(CalendarioEpocaRecuperacao.Fk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy)) _
                            .From(EpocasRecuperacao.Schema) _
                            .InnerJoin(CalendarioEpocaRecuperacao.Fk_EpocaRecuperacaoColumn, EpocasRecuperacao.Pk_EpocaRecuperacaoColumn) _
                            .Where(CalendarioEpocaRecuperacao.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                            .And(EpocasRecuperacao.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                            .And(EpocasRecuperacao.Columns.Ano).IsEqualTo(AnoLectivo) _
                            .ExecuteDataSet
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            If Lista.Contains(CInt(dr("IDDisciplina"))) = False Then Lista.Add(CInt(dr("IDDisciplina")))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Distinct module ids the professor examines for one discipline in one recovery season
    ''' (IDEpoca), also checked against school and year.
    ''' </summary>
    Public Function DaListaModulosExamesEpocaRecuperacaoDoProfessor(ByVal IDProfessor As Integer, ByVal IDDisciplina As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, ByVal IDEpoca As Integer) As List(Of Integer)
        Dim ds As New DataSet()
        Dim Lista As New List(Of Integer)
        ds = DB.Select(New SubSonic.Aggregate(CalendarioEpocaRecuperacao.Fk_ModuloColumn, "IDModulo", SubSonic.AggregateFunction.GroupBy)) _
                            .From(EpocasRecuperacao.Schema) _
                            .InnerJoin(CalendarioEpocaRecuperacao.Fk_EpocaRecuperacaoColumn, EpocasRecuperacao.Pk_EpocaRecuperacaoColumn) _
                            .Where(CalendarioEpocaRecuperacao.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                            .And(CalendarioEpocaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(IDEpoca) _
                            .And(CalendarioEpocaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                            .And(EpocasRecuperacao.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                            .And(EpocasRecuperacao.Columns.Ano).IsEqualTo(AnoLectivo) _
                            .ExecuteDataSet
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            If Lista.Contains(CInt(dr("IDModulo"))) = False Then Lista.Add(CInt(dr("IDModulo")))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Writes an archive copy of a summary before it is deleted. It records the summary's id,
    ''' owner, date, tempo, class, turno, discipline, number, text, module and times, and who
    ''' deleted it from which IP. It must run while the summary still exists; ApagaSumarioWeb calls
    ''' it first.
    ''' </summary>
    Public Sub GuardaRegistoSumarioApagado(ByVal IDSumario As Integer, ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String)

        Dim SoZinho As ProfessorSumario = New ProfessorSumario(IDSumario)
        Dim ProfessorSumarioApa As New ProfessorSumarioApagado
        ProfessorSumarioApa.Fk_Sumario = IDSumario
        ProfessorSumarioApa.Fk_Professor = SoZinho.Fk_Professor
        ProfessorSumarioApa.DataSumario = SoZinho.DataSumario
        ProfessorSumarioApa.Fk_TempoLectivo = SoZinho.Fk_TempoLectivo
        ProfessorSumarioApa.Fk_Turma = SoZinho.Fk_Turma
        ProfessorSumarioApa.Fk_OfertaTurno = SoZinho.Fk_OfertaTurno
        ProfessorSumarioApa.Fk_Disciplina = SoZinho.Fk_Disciplina
        ProfessorSumarioApa.NumeroSumario = SoZinho.NumeroSumario
        ProfessorSumarioApa.Descricao = SoZinho.DescricaoSumario
        ProfessorSumarioApa.Fk_DistribuicaoModulo = SoZinho.Fk_DistribuicaoModulo
        ProfessorSumarioApa.HoraInicio = SoZinho.HoraInicio
        ProfessorSumarioApa.HoraFim = SoZinho.HoraFim
        ProfessorSumarioApa.Fk_Utilizador = IDUtilizador
        ProfessorSumarioApa.TipoUtilizador = TipoUtilizador
        ProfessorSumarioApa.EnderecoIP = EnderecoIP
        ProfessorSumarioApa.Save()
    End Sub

    ''' <summary>
    ''' Opens an audit record of a summary edit, filling the "…Inicial" fields with the summary as
    ''' currently stored, and returns the record's id. For a new summary (id 0) these fields are
    ''' zero or blank and the initial date is flagged as having no value. RegistaLogSumarioFinal
    ''' completes the same record with the saved state, so Inicial must run before the summary
    ''' changes and Final after, using the returned id.
    ''' </summary>
    Public Function RegistaLogSumarioInicial(ByVal IDSumario As Integer, ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String) As Integer
        Dim ProfessorSumarioLogA As New ProfessorSumarioLog
        ProfessorSumarioLogA.Fk_Sumario = IDSumario
        If IDSumario = 0 Then
            ProfessorSumarioLogA.Fk_ProfessorInicial = 0
            ProfessorSumarioLogA.DataSumarioInicialHasValue = False
            ProfessorSumarioLogA.Fk_TempoLectivoInicial = 0
            ProfessorSumarioLogA.Fk_TurmaInicial = 0
            ProfessorSumarioLogA.Fk_OfertaTurnoInicial = 0
            ProfessorSumarioLogA.Fk_DisciplinaInicial = 0
            ProfessorSumarioLogA.NumeroSumarioInicial = 0
            ProfessorSumarioLogA.DescricaoInicial = ""
            ProfessorSumarioLogA.Fk_DistribuicaoModuloInicial = 0
            ProfessorSumarioLogA.HoraInicioInicial = ""
            ProfessorSumarioLogA.HoraFimInicial = ""
        Else
            Dim SoZinho As New ProfessorSumario(IDSumario)
            ProfessorSumarioLogA.Fk_ProfessorInicial = SoZinho.Fk_Professor
            ProfessorSumarioLogA.DataSumarioInicial = SoZinho.DataSumario
            ProfessorSumarioLogA.Fk_TempoLectivoInicial = SoZinho.Fk_TempoLectivo
            ProfessorSumarioLogA.Fk_TurmaInicial = SoZinho.Fk_Turma
            ProfessorSumarioLogA.Fk_OfertaTurnoInicial = SoZinho.Fk_OfertaTurno
            ProfessorSumarioLogA.Fk_DisciplinaInicial = SoZinho.Fk_Disciplina
            ProfessorSumarioLogA.NumeroSumarioInicial = SoZinho.NumeroSumario
            ProfessorSumarioLogA.DescricaoInicial = SoZinho.DescricaoSumario
            ProfessorSumarioLogA.Fk_DistribuicaoModuloInicial = SoZinho.Fk_DistribuicaoModulo
            ProfessorSumarioLogA.HoraInicioInicial = SoZinho.HoraInicio
            ProfessorSumarioLogA.HoraFimInicial = SoZinho.HoraFim
        End If
        ProfessorSumarioLogA.Fk_Utilizador = IDUtilizador
        ProfessorSumarioLogA.TipoUtilizador = TipoUtilizador
        ProfessorSumarioLogA.EnderecoIP = EnderecoIP
        ProfessorSumarioLogA.Save()
        Return ProfessorSumarioLogA.Pk_ProfessorSumarioLog
    End Function


    ''' <summary>
    ''' Completes an audit record opened by RegistaLogSumarioInicial by reloading the summary and
    ''' copying its current state into the plain fields. It also sets Fk_Sumario, which for a newly
    ''' created summary was still 0 when the record was opened.
    ''' </summary>
    Public Sub RegistaLogSumarioFinal(ByVal IDSumarioLog As Integer, ByVal IDSumario As Integer)
        Dim SoZinho As New ProfessorSumario(IDSumario)
        Dim ProfessorSumarioLogA As New ProfessorSumarioLog(IDSumarioLog)
        ProfessorSumarioLogA.Fk_Sumario = IDSumario
        ProfessorSumarioLogA.Fk_Professor = SoZinho.Fk_Professor
        ProfessorSumarioLogA.DataSumario = SoZinho.DataSumario
        ProfessorSumarioLogA.Fk_TempoLectivo = SoZinho.Fk_TempoLectivo
        ProfessorSumarioLogA.Fk_Turma = SoZinho.Fk_Turma
        ProfessorSumarioLogA.Fk_OfertaTurno = SoZinho.Fk_OfertaTurno
        ProfessorSumarioLogA.Fk_Disciplina = SoZinho.Fk_Disciplina
        ProfessorSumarioLogA.NumeroSumario = SoZinho.NumeroSumario
        ProfessorSumarioLogA.Descricao = SoZinho.DescricaoSumario
        ProfessorSumarioLogA.Fk_DistribuicaoModulo = SoZinho.Fk_DistribuicaoModulo
        ProfessorSumarioLogA.HoraInicio = SoZinho.HoraInicio
        ProfessorSumarioLogA.HoraFim = SoZinho.HoraFim
        ProfessorSumarioLogA.Save()
    End Sub

    ''' <summary>
    ''' Returns the text of the highest-numbered summary for the professor, turno, class, discipline
    ''' and module distribution, or "" when none exists or the text is null. It is used to prefill a
    ''' new summary with the previous one's description.
    ''' </summary>
    Public Function RecuperaTextoUltimoSumario(ByVal IDProfessor As Integer, ByVal IDOfertaTurno As Integer, _
                                               ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDDistribuicaoModulo As Integer) As String
        Dim ds As DataSet
        Dim TextoSumario As String = ""
        Dim SQL As String
        SQL = ""
        SQL = "SELECT " & ProfessorSumario.Columns.DescricaoSumario & ", " & ProfessorSumario.Columns.DataSumario & " "
        SQL = SQL & "FROM " & Tables.ProfessorSumario & " "
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_OfertaTurno & " = " & IDOfertaTurno & ") AND (" & _
                    ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
                    ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
                    ProfessorSumario.Columns.Fk_Professor & " = " & IDProfessor & ") AND (" & _
                    ProfessorSumario.Columns.Fk_DistribuicaoModulo & " = " & IDDistribuicaoModulo & ") "
        ' The latest summary is chosen by NumeroSumario, not by date, so it depends on the
        ' numbering kept by GravaNumeracaoSumarios.
        SQL = SQL & "ORDER BY " & ProfessorSumario.Columns.NumeroSumario & " DESC "

        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        If ds.Tables(0).Rows.Count > 0 Then
            If ds.Tables(0).Rows(0)(0) Is DBNull.Value = False Then
                TextoSumario = CStr(ds.Tables(0).Rows(0)(0))
            End If
        End If
        Return TextoSumario
    End Function

    ''' <summary>
    ''' Moves an existing summary to another module distribution. An id with no stored summary is
    ''' ignored. No renumbering is done here.
    ''' </summary>
    Public Sub AlteraDistribuicaoModuloDoSumario(ByVal idSumario As Integer, ByVal IDDistribuicaoModulo As Integer)
        Dim sumario As New ProfessorSumario(idSumario)
        If sumario.IsNew = False Then
            sumario.Fk_DistribuicaoModulo = IDDistribuicaoModulo
            sumario.Save()
        End If
    End Sub

    ''' <summary>
    ''' Finds a professor by tax number (NumeroContribuinte). Returns the first match, or 0 when
    ''' there is none or the key is null.
    ''' </summary>
    Public Function GetPKDocentePeloNif(ByVal NIF As String) As Integer
        Dim ds As DataSet
        ds = DB.Select _
        (DALIDENT.Professor.Columns.Pk_Professor).From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.NumeroContribuinte).IsEqualTo(NIF) _
        .ExecuteDataSet()
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        If ds.Tables(0).Rows(0)(0) Is DBNull.Value Then Return 0
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Same lookup as GetPKDocentePeloNif, but requires the name to match exactly as well.
    ''' </summary>
    Public Function GetPKDocentePeloNifENome(ByVal NIF As String, ByVal Nome As String) As Integer
        Dim ds As DataSet
        ds = DB.Select _
        (DALIDENT.Professor.Columns.Pk_Professor).From(DALIDENT.Professor.Schema) _
        .Where(DALIDENT.Professor.Columns.NumeroContribuinte).IsEqualTo(NIF) _
        .And(DALIDENT.Professor.Columns.Nome).IsEqualTo(Nome) _
        .ExecuteDataSet()
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        If ds.Tables(0).Rows(0)(0) Is DBNull.Value Then Return 0
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Saves joint-class group rows in one batch. A DTO key of 0 creates a new row and any other
    ''' key updates that row's professor assignment and group number. Rows not in the list are left
    ''' untouched; ApagaAulasConjuntas removes them.
    ''' </summary>
    Public Sub GravaGrupoAulasConjuntas(ByVal AulasConjuntas As List(Of DTOs.DTOGrupoAulasConjuntas))
        Dim collection As New GrupoAulasConjuntaCollection()
        For Each DTO As DTOGrupoAulasConjuntas In AulasConjuntas
            Dim aula As New GrupoAulasConjunta(DTO.PK_GrupoAulasConjuntas)
            aula.Fk_OfertaTurnoProfessor = DTO.FK_OfertaProfessor
            aula.Grupo = DTO.Grupo
            collection.Add(aula)
        Next
        collection.BatchSave()
    End Sub

    ''' <summary>
    ''' Lists a professor's active assignments in the classes they teach in a school year, ordered
    ''' by discipline name and turno number, for the joint-class setup screen. Each entry carries
    ''' its existing group row, if any, a display name for the discipline and a label for the class.
    ''' The local services declared below hide the class fields of the same names.
    ''' </summary>
    Public Function DaAulasConjuntasIDProfessor(ByVal IDProfessor As Integer, ByVal AnoLectivo As Integer) As List(Of DTOs.DTOGrupoAulasConjuntas)
        Dim ListaDTO As New List(Of DTOs.DTOGrupoAulasConjuntas)
        Dim ServicoProfessor As New ProfessorService()
        Dim ServicoCurso As CursoService = New CursoService()
        Dim dsTurnos As DataSet = ServicoProfessor.DaListaTurmasProfessor(IDProfessor, AnoLectivo)

        Dim ListaTurmas As List(Of Integer) = New List(Of Integer)

        ' Classes come from ProfessorService.DaListaTurmasProfessor and restrict the assignment
        ' query through an IN filter.
        For Each dr As Data.DataRow In dsTurnos.Tables(0).Rows
            ListaTurmas.Add(CInt(dr("IDTurma")))
        Next

        Dim ds As DataSet = DB.Select(New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(ProfessorTurno.Pk_ProfessorTurnoColumn, "IDOfertaProfessor", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_Turma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Disciplina.SiglaColumn, "Abreviatura", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Curso.NomeColumn.QualifiedName, "NomeCurso", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Turma.DesignacaoColumn.QualifiedName, "NomeTurma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn.QualifiedName, "IDComponenteFormacao", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName, "IDGrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(ProfessorTurno.ActivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                        .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                        .And(OfertaCurricular.Columns.Fk_Turma).In(ListaTurmas).And(ProfessorTurno.Columns.Activo).IsNotEqualTo(0) _
                        .OrderAsc(Disciplina.Columns.NomeExtenso).OrderAsc(OfertaTurno.Columns.Numero) _
                        .ExecuteDataSet

        Dim NomeDisc As String
        Dim tempAula As GrupoAulasConjunta
        Dim nomecurso As String
        Dim ano As String
        For Each drs As DataRow In ds.Tables(0).Rows
            NomeDisc = CStr(drs("Disciplina"))
            ' A turno-split offer gets the " (T<n>)" suffix, as in the class menu.
            If ServicoCurso.VerificaDisciplinaTemTurno(CInt(drs("IDOfertaTurno"))) = True Then
                NomeDisc = CStr(drs("Disciplina")) & " " & "(T" & CStr(drs("NumeroTurno")) & ")"
            End If
            If drs("IDComponenteFormacao") Is DBNull.Value = False Then
                ' Training component 14 combined with a disciplinary option group gets the " - F.
                ' Técnica" suffix. Other components keep the plain name.
                If CInt(drs("IDComponenteFormacao")) = 14 And drs("IDGrupoOpcaoDisciplinar") Is DBNull.Value = False Then
                    NomeDisc = NomeDisc & " - F. Técnica"
                End If
            End If
            ' Loads the group row linked to this professor assignment. When none exists, an empty
            ' record is returned, and its key and group feed the DTO.
            tempAula = New GrupoAulasConjunta(GrupoAulasConjunta.Columns.Fk_OfertaTurnoProfessor, CInt(drs("IDOfertaProfessor")))
            nomecurso = ""
            ' The course name is cut before its first "(", as in DaListaCargosDoProfessor.
            If InStr(CStr(drs("NomeCurso")), "(", CompareMethod.Text) <> 0 Then
                nomecurso = Mid(CStr(drs("NomeCurso")), 1, InStr(CStr(drs("NomeCurso")), "(", CompareMethod.Text) - 1)
            Else
                nomecurso = CStr(drs("NomeCurso"))
            End If

            ano = ""
            ' Year ids 14, 15 and 16 give "1(10)", "2(11)" and "3(12)" before the class and course
            ' names. Other year ids give an empty label.
            Select Case CInt(drs("IDAno"))
                Case 14
                    ano = "1(10)" & " " & CStr(drs("NomeTurma")) & " " & "(" & nomecurso & ")"
                Case 15
                    ano = "2(11)" & " " & CStr(drs("NomeTurma")) & " " & "(" & nomecurso & ")"
                Case 16
                    ano = "3(12)" & " " & CStr(drs("NomeTurma")) & " " & "(" & nomecurso & ")"
            End Select

            ListaDTO.Add(New DTOs.DTOGrupoAulasConjuntas(tempAula.Pk_GrupoAulasConjuntas, CInt(drs("IDOfertaProfessor")), tempAula.Grupo, CInt(drs("Fk_Turma")), _
                                                         ano, CInt(drs("IDDisciplina")), NomeDisc, CInt(drs("IDAno"))))

        Next

        Return ListaDTO
    End Function


    ''' <summary>
    ''' Deletes joint-class group rows by key in one statement. Summaries already carrying a GUID
    ''' are not touched.
    ''' </summary>
    Public Sub ApagaAulasConjuntas(ByVal PKsGrupoAulasConjuntas As List(Of Integer))
        DB.Delete().From(GrupoAulasConjunta.Schema).Where(GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas).In(PKsGrupoAulasConjuntas).Execute()
    End Sub


    ''' <summary>
    ''' Summarises a professor's joint-class groups for a school year: one DTO per group number,
    ''' labelled with the member classes joined by " + ". Example: "1(10) A + 2(11) B". Rows are
    ''' ordered by year, so the labels list lower years first.
    ''' </summary>
    Public Function VerificaProfessorTemAulasConjuntas(ByVal IDProfessor As Integer, ByVal AnoLectivo As Integer) As List(Of DTOs.DTOGrupoAulasConjuntas)
        Dim ListaDTO As New List(Of DTOs.DTOGrupoAulasConjuntas)
        Dim ds As DataSet = DB.Select(New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(GrupoAulasConjunta.Pk_GrupoAulasConjuntasColumn, "IDAulasConjuntas", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(GrupoAulasConjunta.GrupoColumn, "Grupo", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(ProfessorTurno.Pk_ProfessorTurnoColumn, "IDOfertaProfessor", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_Turma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Turma.DesignacaoColumn.QualifiedName, "NomeTurma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAno", SubSonic.AggregateFunction.GroupBy)) _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn, ProfessorTurno.Pk_ProfessorTurnoColumn) _
                        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                        .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                        .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                        .OrderAsc(Turma.Columns.Fk_Ano) _
                        .ExecuteDataSet
        Dim nomeT As String
        Dim Grupo As String
        Dim ListaGrupo As New List(Of Integer)
        For Each drs As DataRow In ds.Tables(0).Rows
            If ListaGrupo.Contains(CInt(drs("Grupo"))) = False Then
                Grupo = ""
                ' Gathers every row of the same group from the result already in memory to build
                ' the combined label, so no second query is needed.
                For Each dqw As DataRow In ds.Tables(0).Select("Grupo = " & CInt(drs("Grupo")) & "")
                    nomeT = ""
                    Select Case CInt(dqw("IDAno"))
                        Case 14
                            nomeT = "1(10) " & CStr(dqw("NomeTurma"))
                        Case 15
                            nomeT = "2(11) " & CStr(dqw("NomeTurma"))
                        Case 16
                            nomeT = "3(12) " & CStr(dqw("NomeTurma"))
                    End Select
                    If Trim(Grupo) = "" Then
                        Grupo = nomeT
                    Else
                        Grupo = Grupo & " + " & nomeT
                    End If
                Next
                ' Only the group number, the label and, in the fourth position, the negated key of
                ' the group's first row are filled. The other positions are zero or empty.
                ListaDTO.Add(New DTOs.DTOGrupoAulasConjuntas(0, 0, CInt(drs("Grupo")), -CInt(drs("IDAulasConjuntas")), Grupo, 0, "", 0))
                ListaGrupo.Add(CInt(drs("Grupo")))
            End If
        Next
        Return ListaDTO
    End Function

    ''' <summary>
    ''' Saves one joint-class summary as one summary per member class. A new save (IDSumario 0)
    ''' creates a GUID, finds the professor's assignments in the same group and year, and maps the
    ''' chosen module to each class's own distribution through its curricular module. An edit reuses
    ''' the stored GUID and rewrites every summary sharing it, each with its own class, turno and
    ''' module. Each saved summary's turno is renumbered. Returns the key of the last summary saved.
    ''' </summary>
    Public Function GavaSumarioProfessorAulasConjuntas(ByVal IDSumario As Integer, ByVal AnoLectivo As Integer, ByVal DataMinimaParaNumeracao As Date, ByVal DataMaximaParaNumeracao As Date,
                                                       ByVal IDGrupoAulasConjuntas As Integer, ByVal FK_Professor As Integer,
                                                       ByVal DataSumario As Date, ByVal FK_TempoLectivo As Integer, ByVal FK_Disciplina As Integer, ByVal FK_DistribuicaoModulo As Integer, ByVal NumeroSumario As Integer, _
                                                       ByVal DescricaoSumario As String, ByVal HoraInicio As String, ByVal HoraFim As String, ByVal TipoDeSumario As Integer, ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String) As Integer

        Dim ServicoProfessorWeb As New ProfessorWebServise()
        Dim ServicoModulo As New ModuloService
        Dim GuidSumario As String = ""
        Dim GruposAC As New GrupoAulasConjunta(IDGrupoAulasConjuntas)
        Dim IDSumarioTemp As Integer = 0

        Dim DistribuicaoM As New DistribuicaoModulo(FK_DistribuicaoModulo)

        If IDSumario = 0 Then
            Dim uniqueKey As Guid
            uniqueKey = System.Guid.NewGuid()
            GuidSumario = uniqueKey.ToString()
        Else
            Dim sumarioAC As New ProfessorSumario(IDSumario)
            GuidSumario = sumarioAC.SumarioAulasConjuntas
        End If

        ' Editing a summary that has no GUID is not a joint summary, so nothing is saved and 0 is
        ' returned.
        If Trim(GuidSumario) = "" Then
            'Retira se não existir id do sumario da AC
            Return 0
        End If


        Dim ds As New DataSet
        ' For a new lesson, the member offers are the professor's assignments in the year whose
        ' group row has the same Grupo number as the given group row.
        If IDSumario = 0 Then
            ds = DB.Select(New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                           New SubSonic.Aggregate(GrupoAulasConjunta.Pk_GrupoAulasConjuntasColumn, "IDAulasConjuntas", SubSonic.AggregateFunction.GroupBy),
                           New SubSonic.Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", SubSonic.AggregateFunction.GroupBy),
                           New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_Turma", SubSonic.AggregateFunction.GroupBy)) _
            .From(ProfessorTurno.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn, ProfessorTurno.Pk_ProfessorTurnoColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(FK_Professor) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
            .And(GrupoAulasConjunta.Columns.Grupo).IsEqualTo(GruposAC.Grupo) _
            .ExecuteDataSet
        Else
            ' For an edit, the members are the summaries already sharing the GUID. Their stored
            ' class, turno and module are reused below.
            ds = DB.Select().From(ProfessorSumario.Schema) _
            .Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(GuidSumario).ExecuteDataSet
        End If

        Dim IDSumarioFK As Integer
        Dim IDTurma As Integer
        Dim IDOfertaTurno As Integer
        Dim FK_Dist_Modulo As Integer
        For Each dr As Data.DataRow In ds.Tables(0).Rows

            'Caso seja para editar os codigos em baixo serão recuperados os dados de cada turma/oferta today
            'Caso contrário serão os dados passados por parametro
            IDSumarioFK = 0
            IDTurma = 0
            IDOfertaTurno = 0
            FK_Dist_Modulo = 0
            If IDSumario = 0 Then
                IDTurma = CInt(dr("FK_Turma"))
                IDOfertaTurno = CInt(dr("IDOfertaTurno"))
                'Vamos obter o IDDistribuicaoModulo correcto para cada turma porque pode ser diferente apesar de ter o mesmo codigo de modulo curricular (Ordem Natural)
                FK_Dist_Modulo = ServicoModulo.DaIDDistribuicaoModulo(CInt(dr("IDOfertaCurricular")), DistribuicaoM.Fk_ModuloCurricular)
            Else
                IDSumarioFK = CInt(dr("PK_ProfessorSumario"))
                IDTurma = CInt(dr("FK_Turma"))
                IDOfertaTurno = CInt(dr("FK_OfertaTurno"))
                FK_Dist_Modulo = CInt(dr("FK_DistribuicaoModulo"))
            End If
            ' Members without a module distribution are skipped, so no summary is saved for them
            ' and their turno is not renumbered.
            If FK_Dist_Modulo <> 0 Then
                IDSumarioTemp = ServicoProfessor.GavaSumarioProfessor(IDSumarioFK, FK_Professor,
                                                    DataSumario, FK_TempoLectivo, IDTurma, IDOfertaTurno,
                                                    FK_Disciplina, FK_Dist_Modulo, NumeroSumario,
                                                    DescricaoSumario, HoraInicio, HoraFim, GuidSumario, TipoDeSumario, IDUtilizador, TipoUtilizador, EnderecoIP)

                Dim listids As New List(Of Integer)
                listids.Add(IDOfertaTurno)
                ' Renumbering runs per member turno, over the caller's date range, right after its
                ' summary is saved.
                ServicoProfessor.GravaNumeracaoSumarios(DataMinimaParaNumeracao, DataMaximaParaNumeracao, FK_Professor, listids, FK_Disciplina, IDTurma)
            End If
        Next
        Return IDSumarioTemp
    End Function

    ''' <summary>
    ''' Returns the offer-turno ids used by the summaries of one joint GUID, for IN filters. A blank
    ''' GUID, or no rows found, gives the single sentinel -1, so the list is never empty.
    ''' </summary>
    Public Function DaListaIDOfertaTurnoSumarioAulasConjuntas(ByVal GuidAC As String) As List(Of Integer)
        Dim ds As DataSet
        Dim ListaInt As New List(Of Integer)
        If Trim(GuidAC) = "" Then
            ListaInt.Add(-1)
            Return ListaInt
        End If
        ds = DB.Select(New SubSonic.Aggregate(ProfessorSumario.Fk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy)).From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(GuidAC) _
        .ExecuteDataSet()
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            If dr("IDOfertaTurno") Is DBNull.Value = False Then
                ListaInt.Add(CInt(dr("IDOfertaTurno")))
            End If
        Next
        If ListaInt.Count = 0 Then
            ListaInt.Add(-1)
        End If
        Return ListaInt
    End Function

    ''' <summary>
    ''' Returns the keys of all summaries sharing the GUID of the given summary, including its own.
    ''' Returns an empty list when it has no GUID.
    ''' </summary>
    Public Function DaListaIDsSumarioAulasConjuntas(ByVal IDSumario As Integer) As List(Of Integer)
        Dim ds As DataSet
        Dim ListaInt As New List(Of Integer)
        Dim SoZinho As New ProfessorSumario(IDSumario)
        If Trim(SoZinho.SumarioAulasConjuntas) = "" Then
            Return ListaInt
        End If
        ds = DB.Select(New SubSonic.Aggregate(ProfessorSumario.Pk_ProfessorSumarioColumn, "IDSumario", SubSonic.AggregateFunction.GroupBy)).From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(SoZinho.SumarioAulasConjuntas) _
        .ExecuteDataSet()
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            If dr("IDSumario") Is DBNull.Value = False Then
                ListaInt.Add(CInt(dr("IDSumario")))
            End If
        Next

        Return ListaInt
    End Function


    ''' <summary>
    ''' True when at least one professor assignment exists on any turno of the curricular offer that
    ''' owns the module distribution, whatever its Activo state.
    ''' </summary>
    Public Function checkProfessorAssociadoDisciplinaModulo(ByVal PKDistribuicaoModulo As Integer) As Boolean
        Dim ds As DataSet
        ds = DB.Select(New SubSonic.Aggregate(ProfessorTurno.Pk_ProfessorTurnoColumn, "ID", SubSonic.AggregateFunction.GroupBy)) _
                              .From(ProfessorTurno.Schema) _
                              .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                              .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                              .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                              .Where(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo) _
                              .IsEqualTo(PKDistribuicaoModulo) _
                              .ExecuteDataSet
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Distinct curricular offers in the class where the professor holds a turno numbered above 1,
    ''' meaning offers split into several turnos. Returns the sentinel -1 alone when there are none,
    ''' so the list can go straight into an IN filter.
    ''' </summary>
    Public Function GetListaFKOfertasCurricularesProfessor(ByVal IDProfessor As Integer, ByVal IDTurma As Integer) As List(Of Integer)
        Dim ds As New DataSet
        Dim Lista As New List(Of Integer)
        ds = DB.Select("DISTINCT " & OfertaCurricular.Columns.Pk_OfertaCurricular) _
                                .From(ProfessorTurno.Schema) _
                                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                                .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                .And(OfertaTurno.Columns.Numero).IsGreaterThan(1) _
                                .ExecuteDataSet
        If ds.Tables(0).Rows.Count = 0 Then
            Lista.Add(-1)
        Else
            Lista = DataTables.Distinct(ds.Tables(0), "Pk_OfertaCurricular").ToList
        End If

        Return Lista
    End Function

    ''' <summary>
    ''' Returns the date part of a summary's date. A summary without a date, or one that does not
    ''' exist, returns the fallback set on the line below.
    ''' </summary>
    Public Function GetDataSumario(ByVal PKSumario As Integer) As DateTime
        Dim dataS As DateTime = New DateTime(1900, 1, 1)
        Dim sumario As ProfessorSumario = New ProfessorSumario(PKSumario)
        If sumario.DataSumarioHasValue = True Then
            dataS = sumario.DataSumario
        End If
        Return dataS.Date
    End Function

    ''' <summary>
    ''' Loads professor details for a list of ids from the identification database (the
    ''' "SubSonicProviderIdentificacao" connection), ordered by name. An empty list gets 0 added,
    ''' which changes the caller's list and keeps the IN clause valid. A blank short name is
    ''' replaced by the first and last name from UtilService.DaPrimeiroUltimoNome.
    ''' </summary>
    Public Function GetDadosDocentes(ByVal LPksDocentes As List(Of Integer)) As List(Of DTOProfessores)
        If LPksDocentes.Count = 0 Then LPksDocentes.Add(0)

        Dim ldto As New List(Of DTOProfessores)
        Dim sql As String
        Dim servUtil As New UtilService()

        sql = BriteRix.DALIDENT.DB.Select().From(DALIDENT.Professor.Schema).BuildSqlStatement
        sql = sql & "WHERE (" & DALIDENT.Professor.Columns.Pk_Professor & " IN " & UtilService.BuildIN(LPksDocentes, "") & ") "
        sql = sql & "ORDER BY " & DALIDENT.Professor.Columns.Nome & ""

        Dim ds As Data.DataTable = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, sql).Tables(0)

        Dim nomeR As String
        For Each dr As DataRow In ds.Rows
            nomeR = dr.Try("NomeReduzido", "")
            If Trim(nomeR) = "" Then nomeR = servUtil.DaPrimeiroUltimoNome(dr.Try("Nome", ""))
            ldto.Add(New DTOProfessores(dr.Try("Nome", ""), nomeR, dr.Try("NumeroContribuinte", ""), _
                                        dr.Try("Email", ""), dr.Try(Of Integer)("FK_Escola", 0), dr.Try(Of Integer)("PK_Professor", 0), _
                                        dr.Try("Telefone", ""), dr.Try("NumID", ""), "", "", dr.Try("ProfessorExternoEscola", False)))
        Next

        Return ldto
    End Function

    ''' <summary>
    ''' Picks the professor with the given key from a list loaded by GetDadosDocentes. When none
    ''' matches, it returns a placeholder with empty fields and only the key set, so callers never
    ''' receive Nothing.
    ''' </summary>
    Public Function GetInfoDocente(ByVal LdtoD As List(Of DTOProfessores), ByVal FKProfessor As Integer) As DTOProfessores
        Dim ldto As DTOProfessores = New DTOProfessores("", "", "", "", 0, FKProfessor, "", "", "", "", False)

        If LdtoD.Exists(Function(x As DTOProfessores) x.PK_Professor = FKProfessor) Then
            ldto = (From y As DTOProfessores In LdtoD
                    Where y.PK_Professor = FKProfessor).FirstOrDefault
        End If

        Return ldto
    End Function

    'Ordem dos Sumarios Turma é : Módulo -> Número do sumário depois os turnos
    Private Function GetSumariosComNumeracaoModulos(ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal ListaIDOfertaTurno As List(Of Integer)) As Dictionary(Of Integer, Integer)
        'Retorna uma lista de todos os sumarios com o ID do sumario para saber o sumario e depois o Integer que é o numero de ordem para saber o seu ordem do modulo X para mete junto aos turnos o numero
        Dim SumariosNumeroModulo As New Dictionary(Of Integer, Integer)
        ' Counts summaries within each module distribution in chronological order (day, then
        ' tempo), across the listed turnos plus turno 0. Example: modules A, B, A in date order
        ' give A:1, B:1, A:2. Summaries without a module share the counter of key 0.
        Dim ds As New DataSet
        Dim ListaIDTurnosCP As New List(Of Integer)
        ' This variable refers to the same list object as the parameter, so adding 0 here also
        ' adds it to the caller's list.
        ListaIDTurnosCP = ListaIDOfertaTurno
        If ListaIDTurnosCP.Contains(0) = False Then
            ListaIDTurnosCP.Add(0)
        End If

        'Obtem todos as datas para dar a volta e obter os códigos todos para os sumários
        Dim SQL As String
        SQL = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.Fk_DistribuicaoModulo) _
            .From(ProfessorSumario.Schema) _
            .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
            .BuildSqlStatement()
        SQL = SQL & "WHERE (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & _
                   ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & UtilService.BuildIN(ListaIDTurnosCP, "") & ") "
        SQL = SQL & "ORDER BY " & ProfessorSumario.Columns.DataSumario & ", " & AnoLectivoTempoLectivo.Columns.Tempo & " "
        ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        Dim NumerosSumariosModulos As New Dictionary(Of Integer, Integer)
        Dim IDModulo As Integer
        For Each dr As Data.DataRow In ds.Tables(0).Rows
            IDModulo = dr.Try("FK_DistribuicaoModulo", 0)
            If NumerosSumariosModulos.ContainsKey(IDModulo) = False Then
                NumerosSumariosModulos.Add(IDModulo, 0)
            End If
            NumerosSumariosModulos(IDModulo) = NumerosSumariosModulos(IDModulo) + 1
            ' Each summary id is added once, with its module's running count at that point. An id
            ' appearing twice in the results would make Add throw.
            SumariosNumeroModulo.Add(dr.Try("Pk_ProfessorSumario", 0), NumerosSumariosModulos(IDModulo))
        Next
        Return SumariosNumeroModulo
    End Function

    ''' <summary>
    ''' Collects the e-mail addresses of the class's professors that pass UtilService.EmailValido.
    ''' Invalid or empty addresses are dropped. A professor listed twice gives their address twice.
    ''' </summary>
    Public Function GetListaEmailsProfsDaTurma(ByVal pkturma As Integer) As List(Of String)
        Dim serP As New ProfessorService
        Dim serU As New UtilService
        Dim lista As New List(Of String)
        Dim p As DALIDENT.Professor
        Dim IDProf As Integer
        For Each dr As DataRow In serP.DaListaProfessoresTurma(pkturma).Rows
            IDProf = dr.Try(Of Integer)("IDProfessor", 0)
            p = New DALIDENT.Professor(IDProf)
            If serU.EmailValido(p.Email) Then lista.Add(p.Email)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' The teachers (not deleted) with a shift in a class of the school in the school year, by name.
    ''' </summary>
    Public Function GetDocentesDaEscola(anoLectivo As Integer, pkEscolaAgrupamento As Integer) As List(Of Professor)
        ' Grouping on the professor column gives one row per professor assigned to any turno of a
        ' class in that year and school grouping, whatever the Activo flag. Each is then loaded as
        ' a record. Ids with no stored professor (IsNew) or flagged Apagado are left out, and the
        ' rest are ordered by Nome.
        Dim dt As DataTable = DB.Select(New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, "FK_Professor", SubSonic.AggregateFunction.GroupBy)) _
            .From(ProfessorTurno.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(Turma.Columns.Fk_EscolaAgrupamento).IsEqualTo(pkEscolaAgrupamento) _
            .ExecuteDataSet().Tables(0)

        Dim professores As New List(Of Professor)
        For Each row As DataRow In dt.Rows
            Dim professor As New Professor(row.Try("FK_Professor", 0))
            If Not professor.IsNew AndAlso Not professor.Apagado Then professores.Add(professor)
        Next
        Return professores.OrderBy(Function(p) p.Nome).ToList()
    End Function

End Class
End Namespace
