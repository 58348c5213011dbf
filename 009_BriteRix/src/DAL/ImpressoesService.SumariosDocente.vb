' Builds a printable table of lesson summaries for one class over a date range, optionally limited
' to one teacher, with one output row per summary. A first query reads the summaries with their
' discipline, school year, class, time slot and module. A second query reads student absences for
' the class's offer turns in the same range. Each summary is then matched to absences on the same
' offer turn, slot number and day, and enriched through per-call dictionaries that cache entity
' lookups. The rows come out in the summary query's order, latest day and latest slot first.
Imports BriteRix.DALIDENT
Imports SubSonic.Utilities
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class ImpressoesService


#Region "Sumários Professor"
    ''' <summary>
    ''' retorna a impressão dos sumários por docente
    ''' </summary>
    ''' <param name="IDTurma"></param>
    ''' <param name="DataInicio"></param>
    ''' <param name="DataFim"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Function ImprimirSumariosDocente(ByVal IDTurma As Integer, _
                                             ByVal DataInicio As Date, _
                                             ByVal DataFim As Date, _
                                             ByVal IDProfessor As Integer, _
                                             ByVal OrdemNaturalModulos As Boolean, _
                                             ByVal ImpP027 As Boolean, _
                                             ByVal ImprimirFCT As Boolean) As DataTable

        ' Supplies the offer-turn IDs of the class, which limit the absence query further down.
        Dim ServicoTurmas As New TurmaWebService
        Dim ListaAlunos As String
        Dim SQLQuery As String
        Dim ListIDsProfessor As List(Of Integer)
        Dim DSResult As DataSet
        Dim DSResultAlunos As DataSet
        Dim ResultTable As DataTable
        Dim Resultview As DataView
        Dim LastPkProfessor As Integer
        Dim NumSumario As Integer
        Dim ListaNumerosProf As ProfessorCollection
        Dim ListaProf As List(Of Professor)
        ' These dictionaries live only for this call, and each caches one entity lookup per key,
        ' so a key repeated across many summaries loads its entity once.
        Dim DictTempoPeriodos As Dictionary(Of Integer, Integer)
        Dim DictPkAluno As Dictionary(Of Integer, Integer)
        Dim lstAlunosPorAulaP027 As Dictionary(Of Integer, Boolean)
        Dim DistModuloO As Dictionary(Of Integer, Integer)
        Dim DictNumTurnos As Dictionary(Of Integer, Integer)
        Dim TempoDict As Integer

        ' Column order must match the order of the values passed to Rows.Add at the end of the
        ' main loop.
        ResultTable = New DataTable

        ResultTable.Columns.Add("Data", GetType(Date))
        ResultTable.Columns.Add("Disciplina", GetType(String))
        ResultTable.Columns.Add("Docente", GetType(String))
        ResultTable.Columns.Add("NumSumario", GetType(Double))
        ResultTable.Columns.Add("Tempo", GetType(Double))
        ResultTable.Columns.Add("NumModulo", GetType(String))
        ResultTable.Columns.Add("TextoSumario", GetType(String))
        ResultTable.Columns.Add("FaltasAlunos", GetType(String))
        ResultTable.Columns.Add("Turma", GetType(String))

        ResultTable.AcceptChanges()

        ' Builds a SQL IN list that always starts with -1, so offer turns 5 and 8 give "(-1, 5,
        ' 8)" and a class with no offer turns still gives the valid "(-1)".
        ListaAlunos = "(-1"
        Dim ListasOfertasTurno As List(Of Integer) = ServicoTurmas.DaListaOfertasTurnoTurma(IDTurma)
        For K As Integer = 0 To ListasOfertasTurno.Count - 1
            ListaAlunos &= ", " & ListasOfertasTurno(K)
        Next 'K
        ListaAlunos &= ")"

        DSResult = New DataSet

        ' Inner joins drop summaries that lack a class, discipline, school year or time slot,
        ' while the left joins keep summaries with no module distribution, leaving Codigo and
        ' Fk_DistribuicaoModulo as DBNull.
        SQLQuery = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, _
                                ProfessorSumario.Columns.DataSumario, _
                                AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo, _
                                AnoLectivoTempoLectivo.Columns.Tempo, _
                                AnoLectivoTempoLectivo.Columns.HoraInicio, _
                                AnoLectivoTempoLectivo.Columns.HoraTermo, _
                                ProfessorSumario.Columns.NumeroSumario, _
                                ProfessorSumario.Columns.DescricaoSumario, _
                                ProfessorSumario.Columns.DataGravacao, _
                                ModuloCurricular.Columns.Codigo, _
                                ProfessorSumario.Columns.Fk_DistribuicaoModulo, _
                                ProfessorSumario.Columns.Fk_Professor, _
                          Tables.Disciplina & "." & _
                                Disciplina.Columns.NomeExtenso & " AS NomeDisciplina", _
                          Tables.NomeAnoEscolar & "." & _
                                NomeAnoEscolar.Columns.Designacao & " AS Ano", _
                          Tables.Turma & "." & _
                                Turma.Columns.Designacao & " AS Turma", _
                                ProfessorSumario.Columns.Fk_OfertaTurno).From(ProfessorSumario.Schema).InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorSumario.Fk_DisciplinaColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn).LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn).LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement

        ' A zero IDProfessor means every teacher of the class; otherwise a teacher filter is added
        ' to the same date range and class conditions.
        If IDProfessor <> 0 Then
            SQLQuery &= "WHERE (" & _
                                ProfessorSumario.Columns.Fk_Professor & " = " & _
                                IDProfessor & _
                                ") AND " & _
                                UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicio, DataFim) & _
                                " AND (" & _
                                ProfessorSumario.Columns.Fk_Turma & _
                                " = " & IDTurma & ") "
        Else
            SQLQuery &= "WHERE " & _
                            UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicio, DataFim) & _
                            " AND (" & _
                            ProfessorSumario.Columns.Fk_Turma & _
                            " = " & IDTurma & ") "
        End If

        ' When ImprimirFCT is False, summaries of discipline 323 are left out of the result.
        If Not ImprimirFCT Then
            SQLQuery &= " AND (" & Disciplina.Columns.Pk_Disciplina & " <> 323) "
        End If

        ' The result rows keep this order, because the main loop walks the table's Rows and not
        ' the sorted view built below.
        SQLQuery &= "ORDER BY " & ProfessorSumario.Columns.DataSumario & " DESC, " & AnoLectivoTempoLectivo.Columns.Tempo & " DESC"

        DSResult = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLQuery)

        ' The distinct teacher IDs feed a single batched load of Professor entities, and an empty
        ' list is swapped for {0} so the IN condition always has a value.
        ListIDsProfessor = CType(DSResult.Tables(0).Distinct(ProfessorSumario.Columns.Fk_Professor), IEnumerable(Of Integer)).ToList

        ListaNumerosProf = New ProfessorCollection
        ListaProf = ListaNumerosProf.Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, IIf(ListIDsProfessor.Count = 0, New Integer() {0}.ToList, ListIDsProfessor)).Load().GetList

        Resultview = DSResult.Tables(0).DefaultView

        ' Sorting the view groups rows by teacher, so the loop below can spot each new ID by
        ' comparing it with the previous one, giving one list entry per teacher.
        Resultview.Sort = "FK_Professor"

        Dim ListaIDsProfLimpa As New List(Of Integer)
        LastPkProfessor = 0

        For Each Linha As DataRowView In Resultview

            If LastPkProfessor <> CInt(Linha.Item("FK_Professor")) Then

                ListaIDsProfLimpa.Add(CInt(Linha.Item("FK_Professor")))

            End If

            LastPkProfessor = CInt(Linha.Item("FK_Professor"))

        Next 'Linha

        ' Grouping by student, offer turn, day and slot makes a student appear once per slot, even
        ' when several absence types are recorded for that slot; the dates are written
        ' day-month-year and read back by SQL Server style 105.
        SQLQuery = DB.Select(Matricula.Columns.Fk_Aluno, _
                                     LinhaMatricula.Columns.Fk_OfertaTurno, _
                                     LinhaMatriculaFaltum.Columns.DataFalta, _
                                     TempoTipoFaltum.Columns.Tempo).From(LinhaMatriculaFaltum.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn).BuildSqlStatement & _
                            "WHERE (" & LinhaMatricula.Columns.Fk_OfertaTurno & " IN " & ListaAlunos & _
                            ") AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) " & _
                            "GROUP BY " & Matricula.Columns.Fk_Aluno & ", " & LinhaMatricula.Columns.Fk_OfertaTurno & ", " & LinhaMatriculaFaltum.Columns.DataFalta & _
                            ", " & TempoTipoFaltum.Columns.Tempo & " "

        SQLQuery &= "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " "

        DSResultAlunos = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLQuery)

        ' For each teacher, rewrites the school-year label of that teacher's rows, so "10", "11"
        ' and "12" become "1(10)", "2(11)" and "3(12)" and other values stay as they are.
        ' AcceptChanges keeps these edits from showing as pending changes.
        For K As Integer = 0 To ListaIDsProfLimpa.Count - 1

            NumSumario = DSResult.Tables(0).Select("FK_Professor = " & ListaIDsProfLimpa(K) & "").Length

            For Each row As DataRow In DSResult.Tables(0).Select("FK_Professor = " & ListaIDsProfLimpa(K) & "")
                Select Case CStr(row("Ano"))
                    Case "10"
                        row("Ano") = "1(10)"
                    Case "11"
                        row("Ano") = "2(11)"
                    Case "12"
                        row("Ano") = "3(12)"
                End Select

                NumSumario -= 1
                row.AcceptChanges()
            Next
        Next
        DictTempoPeriodos = New Dictionary(Of Integer, Integer)
        DictPkAluno = New Dictionary(Of Integer, Integer)
        lstAlunosPorAulaP027 = New Dictionary(Of Integer, Boolean)
        DictNumTurnos = New Dictionary(Of Integer, Integer)
        DistModuloO = New Dictionary(Of Integer, Integer)

        ' Produces one output row per summary. ListaAlunosDiaTurno starts empty for each summary,
        ' so one with no matching absences gets an empty FaltasAlunos.
        For Each rowS As DataRow In DSResult.Tables(0).Rows

            Dim ListaAlunosDiaTurno As String = ""
            Dim PkTempoLectivo As Integer = CInt(rowS.Item("Pk_AnoLectivoTempoLectivo"))

            ' The slot number comes from the AnoLectivoTempoLectivo entity and is cached only when
            ' it has a value. A slot without a value is reloaded for every summary that uses it,
            ' and those summaries get no absences.
            If Not DictTempoPeriodos.ContainsKey(PkTempoLectivo) Then

                Dim TP As New AnoLectivoTempoLectivo(CInt(rowS("Pk_AnoLectivoTempoLectivo")))

                If TP.TempoHasValue Then
                    DictTempoPeriodos.Add(rowS("Pk_AnoLectivoTempoLectivo"), TP.Tempo)
                End If
            End If

            If DictTempoPeriodos.TryGetValue(PkTempoLectivo, TempoDict) Then

            ' Absence rows must share the summary's offer turn and slot number; the day is
            ' compared separately because the filter string does not include it.
            For Each RowAluno As DataRow In DSResultAlunos.Tables(0).Select("FK_OfertaTurno = " & CInt(rowS("FK_OfertaTurno")) & " AND Tempo = " & TempoDict & "")

                ' Both dates pass through CDateMinha first, so an absence and a summary match only
                ' when that helper makes their dates equal.
                If UtilService.CDateMinha(RowAluno("DataFalta")) = UtilService.CDateMinha(rowS("DataSumario")) Then
                    Dim PkAluno As Integer

                    ' The list shows each student's process number rather than the student key,
                    ' loaded once per student through IdentAluno. For example, absent students
                    ' with process numbers 120 and 87 yield "120, 87", in the absence query's date
                    ' order.
                    If Not DictPkAluno.ContainsKey(RowAluno("FK_Aluno")) Then

                        Dim TA As New IdentAluno(CInt(RowAluno("FK_Aluno")))

                        DictPkAluno.Add(RowAluno("FK_Aluno"), TA.NumeroProcesso)

                    End If

                    PkAluno = DictPkAluno(RowAluno("FK_Aluno"))

                    If Trim(ListaAlunosDiaTurno) = "" Then
                        ListaAlunosDiaTurno = PkAluno
                    Else
                        ListaAlunosDiaTurno &= ", " & PkAluno
                    End If

                End If

            Next 'RowAluno
            End If

            Dim ListaNomeDisc As String = rowS.Item("NomeDisciplina")

            ' Whether the offer turn's discipline has turns is asked once per offer turn and
            ' cached, and a turn suffix is appended to the discipline name only when it does.
            If Not lstAlunosPorAulaP027.ContainsKey(rowS("FK_OfertaTurno")) Then

                lstAlunosPorAulaP027.Add(rowS("FK_OfertaTurno"), ServicoCurso.VerificaDisciplinaTemTurno(rowS("FK_OfertaTurno")))

            End If


            If lstAlunosPorAulaP027(rowS.Item("FK_OfertaTurno")) Then
                'Impressos P027
                If CInt(rowS.Item("FK_OfertaTurno")) = 0 Then
                    ' Offer turn 0 is labelled T0 without loading an OfertaTurno. Other IDs show
                    ' that turn's Numero, so turn number 2 turns the name into "NomeDisciplina
                    ' (T2)".
                    ListaNomeDisc = ListaNomeDisc & " (T0)"
                Else

                    If Not DictNumTurnos.ContainsKey(rowS.Item("FK_OfertaTurno")) Then

                        Dim OT As New OfertaTurno(CInt(rowS("FK_OfertaTurno")))

                        DictNumTurnos.Add(rowS.Item("FK_OfertaTurno"), OT.Numero)
                    End If

                    ListaNomeDisc = ListaNomeDisc & " (T" & DictNumTurnos(rowS.Item("FK_OfertaTurno")) & ")"
                End If
            End If

            ' The module column defaults to the module code, or to an empty string when the
            ' summary has no module.
            Dim NumModulo As String = If(IsDBNull(rowS.Item("Codigo")), "", CStr(rowS.Item("Codigo")))

            ' When OrdemNaturalModulos is False, the code is replaced by the distribution's Ordem,
            ' cached per distribution. Summaries without a distribution keep the empty string.
            If Not OrdemNaturalModulos AndAlso Not IsDBNull(rowS("Fk_DistribuicaoModulo")) Then

                If Not DistModuloO.ContainsKey(rowS("Fk_DistribuicaoModulo")) Then

                    Dim DM As New DistribuicaoModulo(CInt(rowS("Fk_DistribuicaoModulo")))
                    DistModuloO.Add(rowS("Fk_DistribuicaoModulo"), DM.Ordem)
                End If

                NumModulo = DistModuloO(rowS("Fk_DistribuicaoModulo"))
            End If

            ' Try reads the teacher ID with 0 as a fallback, and the name then comes from the
            ' Professor list loaded earlier rather than from a query per row.
            Dim IDProfessorSumario As Integer = rowS.Try(ProfessorSumario.Columns.Fk_Professor, 0)

            Dim ProfSEL As Professor = ListaProf.Find(Function(t) t.Pk_Professor = IDProfessorSumario)

            ' Values follow the column order set up at the top. The last column joins the
            ' rewritten school-year label and the class designation with a space, so a year "10"
            ' row starts with "1(10) " followed by the class name.
            ResultTable.Rows.Add(rowS.Item("DataSumario"), _
                                  ListaNomeDisc, _
                                  ProfSEL.Nome, _
                                  rowS.Item("NumeroSumario"), _
                                  rowS.Item("Tempo"), _
                                  NumModulo, _
                                  rowS.Item("DescricaoSumario"), _
                                  ListaAlunosDiaTurno, _
                                  CStr(rowS.Item("Ano")) & " " & CStr(rowS.Item("Turma")))
        Next 'row

        ' Committing leaves every row in the Unchanged state for the caller.
        ResultTable.AcceptChanges()

        Return ResultTable
    End Function
#End Region

End Class
End Namespace
