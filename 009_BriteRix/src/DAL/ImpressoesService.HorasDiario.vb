' Builds a daily hours table for one class, with one row per student. The row holds 23 day
' columns, the total hours, and the number of days that reached a minimum. It first loads the
' enrolment lines, lesson summaries and absence (falta) rows for the class in bulk and indexes
' them in dictionaries keyed by enrolment ID. It then walks each student's requested days. A
' student whose enrolment ended gets the day's value from the absence service. Every other student
' gets the lessons held for their turno offers minus their absences. Both values are scaled by a
' minutes factor, adjusted for recovered absences when asked, and topped up with FCT hours.
Imports MilaLia.Core
Imports MilaLia.Core.Enumeradores
Imports MilaLia.Core.Enumeradores.PropostasEstruturasAnuais
Imports SubSonic
Imports System.Linq.Queryable
Imports System.Web
Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class ImpressoesService


        ''' <summary>
        ''' ListaDias holds one entry per day column: a day number when Mes is non-zero, a full date
        ''' string when Mes is 0, or "0" for a blank column. At least 23 entries are needed, because
        ''' the final row reads ListaTempos(0) to (22). Entries past the 23rd still add to Total and
        ''' DisAReceber. A NumeroFaltasPerdeDireitoSubsidio of 0 turns the loss-of-entitlement check
        ''' off.
        ''' </summary>
        Public Function ImprimirHorasAlunosDiario(ByVal IDTurma As Integer, ByVal Mes As Integer, ByVal Ano As Integer, ByVal ListaDias As List(Of String), ByVal MinimoHoras As Double, ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal IncluirFaltasRecuperadas As Boolean, ByVal NumeroFaltasPerdeDireitoSubsidio As Integer) As DataTable
            Dim TabelaHorasAluno As New DataTable
            Dim ListaMeses As New List(Of Integer)
            Dim Servico As New FCTService
            ' With a fixed month, the month filter is that single month. With Mes 0, the list is
            ' filled from the dates in ListaDias below.
            If Mes <> 0 Then
                ListaMeses = (New Integer() {Mes}).ToList

            End If
            TabelaHorasAluno.Columns.Add("IDAluno", GetType(Integer))

            TabelaHorasAluno.Columns.Add("NomeAluno", GetType(String))

            ' The 23 day columns are filled by position from ListaTempos, so their order follows
            ' ListaDias.
            TabelaHorasAluno.Columns.Add("PrimeiroDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("SegundoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("TerceiroDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("QuartoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("QuintoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("SextoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("SetimoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("OitavoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("NonoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoDia", GetType(Double))

            TabelaHorasAluno.Columns.Add("DecimoPrimeiroDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoSegundoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoTerceiroDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoQuartoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoQuintoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoSextoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoSetimoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoOitavoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("DecimoNonoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("VigesimoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("VigesimoPrimeiroDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("VigesimoSegundoDia", GetType(Double))
            TabelaHorasAluno.Columns.Add("VigesimoTerceiroDia", GetType(Double))

            ' Total is the sum of all day hours. DisAReceber counts the days that reached
            ' MinimoHoras without losing the entitlement.
            TabelaHorasAluno.Columns.Add("Total", GetType(Double))
            TabelaHorasAluno.Columns.Add("DisAReceber", GetType(Double))
            TabelaHorasAluno.AcceptChanges()

            Dim DataSituacao As Date
            ' The students come from the class list, but every lookup below is keyed by each
            ' student's IDMatricula.
            Dim ListaAlunos = ServicoTurma.DaListaAlunosTurma(IDTurma)
            ' Maps each enrolment to the turno offer IDs whose lesson summaries count toward its
            ' hours.
            Dim DictAlunosOfertas As New Dictionary(Of Integer, List(Of Integer))
            ' Maps each enrolment to "offerID#situationDate" strings for its Inativo lines, whose
            ' lessons count only before that date.
            Dim DictAlunosOfertasDataSituacao As New Dictionary(Of Integer, List(Of String))

            Dim Listaofer As List(Of Integer)
            Dim ListaOfertasDataSusp As List(Of String)
            Dim TinhaSituacao As Boolean = False
            ' Taken before Mes may be overwritten below, so it still records that the caller
            ' passed month 0 and that ListaDias holds full dates.
            Dim IsMesAllSelected As Boolean = Mes = 0
            ' Strings longer than 3 characters are treated as full dates, and their distinct
            ' months become the month filter. Mes and Ano are then taken from the first entry, and
            ' the Inativo cut-off, the SQL year filter and the FCT lookup all use them. With one
            ' entry or fewer, nothing is derived.
            If Mes = 0 AndAlso ListaDias.Count > 1 Then
                For i = 0 To ListaDias.Count - 1
                    If ListaDias(i).Length > 3 Then
                        Dim MesDia = UtilService.CDateMinha(ListaDias(i)).Month
                        If (Not ListaMeses.Contains(MesDia)) Then
                            ListaMeses.Add(MesDia)
                        End If
                    End If
                Next
                If ListaDias(0).Length > 3 Then
                    Mes = UtilService.CDateMinha(ListaDias(0)).Month
                    Ano = UtilService.CDateMinha(ListaDias(0)).Year
                End If
            End If


            Dim DictSit As New Dictionary(Of Integer, Date)
            Dim TabelaHorasExcecao As DataSet

            ' Groups the enrolment lines of the class's curricular offers by situation date,
            ' situation, enrolment and turno offer. This gives one row per distinct combination.
            ' The last two entries have no alias and are not read below.
            Dim colunas(5) As Aggregate
            colunas(0) = New Aggregate(LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.GroupBy)
            colunas(1) = New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", AggregateFunction.GroupBy)
            colunas(2) = New Aggregate(LinhaMatricula.Fk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)
            colunas(3) = New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy)
            colunas(4) = New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy)
            colunas(5) = New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy)

            TabelaHorasExcecao = DB.Select(colunas).From(LinhaMatricula.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

            ' A null ID falls back to 0, so lines with a missing enrolment all collect under key
            ' 0.
            For Each Row As DataRow In TabelaHorasExcecao.Tables(0).Rows
                Dim IDMatricula As Integer = 0
                Dim IDSituacao As Integer = 0
                Dim IDOferta As Integer = 0

                If Row("IDMatricula") IsNot DBNull.Value Then
                    IDMatricula = CInt(Row("IDMatricula"))
                End If


                If Row("IDOfertaTurno") IsNot DBNull.Value Then
                    IDOferta = CInt(Row("IDOfertaTurno"))
                End If
                If Row("IDSituacaoMatricula") IsNot DBNull.Value Then
                    IDSituacao = CInt(Row("IDSituacaoMatricula"))
                End If

                ' Only ended situations that carry a date mark the enrolment as having left:
                ' Anulado, Transferido, Concluido or Saiu. The first such date seen per enrolment
                ' is kept, and it later sends that student through the service-based branch.
                If Row("DataSituacao") IsNot DBNull.Value AndAlso (IDSituacao = SituacaoMatricula.Anulado Or IDSituacao = SituacaoMatricula.Transferido Or IDSituacao = SituacaoMatricula.Concluido Or IDSituacao = SituacaoMatricula.Saiu) Then
                    DataSituacao = UtilService.CDateMinha(CStr(Row("DataSituacao"))).Date

                    If Not DictSit.ContainsKey(IDMatricula) Then
                        DictSit.Add(IDMatricula, DataSituacao)
                    End If
                End If
                ' An active line adds its offer directly. An Inativo line is kept only when its
                ' situation date falls after the first day of Mes/Ano. It is then also logged with
                ' that date so its later lessons are excluded. An earlier-dated Inativo line adds
                ' nothing, so a later row may still create the entry.
                If Not DictAlunosOfertas.ContainsKey(IDMatricula) Then
                    If IDSituacao <> SituacaoMatricula.Inativo Then
                        Listaofer = New List(Of Integer)
                        Listaofer.Add(IDOferta)
                        DictAlunosOfertas.Add(IDMatricula, Listaofer)

                    Else

                        ' Example: Mes 3 builds "01-03-" followed by Ano. An Inativo line dated
                        ' later in that month is kept, and one dated in the month before is
                        ' dropped.
                        If Row("DataSituacao") IsNot DBNull.Value AndAlso UtilService.CDateMinha(CStr(Row("DataSituacao"))).Date > UtilService.CDateMinha("01-" & CStr(IIf(Mes < 10, "0", "")) & Mes & "-" & Ano) Then

                            Listaofer = New List(Of Integer)
                            Listaofer.Add(IDOferta)
                            DictAlunosOfertas.Add(IDMatricula, Listaofer)
                            ListaOfertasDataSusp = New List(Of String)
                            ListaOfertasDataSusp.Add(IDOferta & "#" & CStr(Row("DataSituacao")))
                            If Not DictAlunosOfertasDataSituacao.ContainsKey(IDMatricula) Then
                                DictAlunosOfertasDataSituacao.Add(IDMatricula, ListaOfertasDataSusp)

                            Else
                                DictAlunosOfertasDataSituacao(IDMatricula).Add(IDOferta & "#" & CStr(Row("DataSituacao")))
                            End If
                        End If
                    End If

                Else
                    ' Same rules as above for an enrolment that is already in the dictionary, but
                    ' appending to its existing list.
                    If IDSituacao <> SituacaoMatricula.Inativo Then
                        DictAlunosOfertas(IDMatricula).Add(IDOferta)
                    Else
                        If Row("DataSituacao") IsNot DBNull.Value AndAlso UtilService.CDateMinha(CStr(Row("DataSituacao"))).Date > UtilService.CDateMinha("01-" & CStr(IIf(Mes < 10, "0", "")) & Mes & "-" & Ano) Then
                            DictAlunosOfertas(IDMatricula).Add(IDOferta)
                            ListaOfertasDataSusp = New List(Of String)
                            ListaOfertasDataSusp.Add(IDOferta & "#" & CStr(Row("DataSituacao")))
                            If Not DictAlunosOfertasDataSituacao.ContainsKey(IDMatricula) Then
                                DictAlunosOfertasDataSituacao.Add(IDMatricula, ListaOfertasDataSusp)

                            Else

                                DictAlunosOfertasDataSituacao(IDMatricula).Add(IDOferta & "#" & CStr(Row("DataSituacao")))
                            End If
                        End If
                    End If
                End If

            Next
            ' Lesson summaries of the class are fetched with a WHERE clause appended as text to
            ' the generated SELECT. They are limited to the same discipline exclusion and
            ' year/month filters as the absence query, so both cover the same period.
            Dim strQuery = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.Fk_OfertaTurno, ProfessorSumario.Columns.DataSumario).From(ProfessorSumario.Schema).BuildSqlStatement

            strQuery &= "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & ProfessorSumario.Columns.Fk_Disciplina & " <> 323) "

            If Ano <> 0 Then
                strQuery &= "AND (YEAR(" & ProfessorSumario.Columns.DataSumario & ") =  " & Ano & ") "
            End If
            ' Whenever Mes is non-zero, ListaMeses already holds that month, so the IN list is
            ' never empty when this clause is added.
            If Mes <> 0 OrElse ListaMeses.Count > 0 Then
                strQuery &= "AND (MONTH(" & ProfessorSumario.Columns.DataSumario & ") IN  " & UtilService.BuildIN(ListaMeses, "") & ") "
            End If
            strQuery &= "GROUP BY " & ProfessorSumario.Columns.Pk_ProfessorSumario & ", " & ProfessorSumario.Columns.Fk_OfertaTurno & ", " & ProfessorSumario.Columns.DataSumario & " "
            Dim DataSumarios As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strQuery)
            ' Fetches absence rows for the class. Each row carries the enrolment, the absence
            ' date, and the line's situation and situation date, so that days after a line ended
            ' can be skipped.
            Dim strQueryFaltas = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, LinhaMatricula.Columns.Fk_Matricula, LinhaMatriculaFaltum.Columns.DataFalta, LinhaMatricula.Columns.Fk_SituacaoMatricula, LinhaMatricula.Columns.DataSituacao).From(LinhaMatriculaFaltum.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

            ' Only absence type IDs 1, 3 and 4 are counted.
            strQueryFaltas &= "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4)) AND (" & MatrizCurricular.Columns.Fk_Disciplina & " <> 323) "

            If Ano <> 0 Then
                strQueryFaltas &= "AND (YEAR(" & LinhaMatriculaFaltum.Columns.DataFalta & ") =  " & Ano & ") "
            End If
            If Mes <> 0 OrElse ListaMeses.Count > 0 Then
                strQueryFaltas &= "AND (MONTH(" & LinhaMatriculaFaltum.Columns.DataFalta & ") IN  " & UtilService.BuildIN(ListaMeses, "") & ") "
            End If

            ' The grouping also uses the tempo column, which yields one row per distinct tempo of
            ' an absence. Counting rows below therefore counts these rows rather than single
            ' absence records.
            strQueryFaltas &= "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & ", " & LinhaMatricula.Columns.Fk_Matricula & ", " & LinhaMatriculaFaltum.Columns.DataFalta & ", " & TempoTipoFaltum.Columns.Tempo & ", " & LinhaMatricula.Columns.Fk_SituacaoMatricula & ", " & LinhaMatricula.Columns.DataSituacao & " "
            Dim Faltas As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strQueryFaltas)

            Dim ListMedidas As New List(Of DTOMedidasCorretivasRecuperacao)
            ' Recovery measures are loaded once for all students and filtered per student and day
            ' in the loop. When the flag is off, the list stays empty.
            If IncluirFaltasRecuperadas Then
                ListMedidas = ServicoEstatutoAluno.GetMedidasCorretivasRecuperacao(ListaAlunos.Select(Function(f) f.IDMatricula).ToList)
            End If

            For Each Aluno As DTOListaAlunosDirectorTurma In ListaAlunos
                Dim IDMatricula As Integer = Aluno.IDMatricula


                Dim ListaTempos As New List(Of Double)
                Dim somaHoraUltimoDiaMes As Double = 0
                Dim DisciplinasAReceber As Integer = 0
                ' Holds the FCT hours per calendar date across all selected months. Add throws if
                ' two month calls return the same date.
                Dim HorasTotalFCT As New Dictionary(Of Date, Double)
                For i As Integer = 0 To ListaMeses.Count - 1
                    ' Every month is looked up with the same Ano, which is the first date's year
                    ' when Mes was 0.
                    Dim HorasFCTMes As Dictionary(Of Date, Double) = Servico.DaTotalHorasFrequentadasFCTAluno_MesAno(Aluno.FK_Aluno, IDTurma, Ano, ListaMeses(i))
                    For Each key In HorasFCTMes.Keys
                        HorasTotalFCT.Add(key.Date, HorasFCTMes(key))
                    Next
                Next
                ' DataSituacao is shared across iterations and only holds this student's value
                ' when TinhaSituacao is True.
                If DictSit.ContainsKey(IDMatricula) Then
                    TinhaSituacao = True
                    DataSituacao = DictSit(IDMatricula)
                Else
                    TinhaSituacao = False
                End If
                    For i = 0 To ListaDias.Count - 1

                        Dim TempoLectivo As Integer = 0
                        Dim TotalFaltas As Integer = 0
                        Dim Tempo As Double = 0
                        Dim TempoTotalUnico As Integer = 0
                        Dim PerdeDireito As Boolean = False
                        ' "0" marks an empty column. It fills its column with 0 and adds nothing
                        ' to Total or DisAReceber.
                        If ListaDias(i) = "0" Then
                            ListaTempos.Add(0)
                        Else

                            Dim DataDia As String = ""
                            If IsMesAllSelected Then
                                DataDia = ListaDias(i)

                            Else
                                Dim Dia As String = ""
                                ' Day numbers are padded to two digits and joined with the padded
                                ' month and the year. For example, "5" with Mes 3 gives "05-03-"
                                ' followed by Ano.
                                If CInt(ListaDias(i)) < 10 Then
                                    Dia = "0" & ListaDias(i)
                                Else
                                    Dia = ListaDias(i)
                                End If
                                DataDia = Dia & "-" & CStr(IIf(Mes < 10, "0", "")) & Mes & "-" & Ano

                            End If

                            ' An enrolment with an ended situation takes the day's value from the
                            ' absence service, with DataSituacao passed along. A result of -1
                            ' becomes 0.
                            If TinhaSituacao Then

                                TotalFaltas = ServicoFaltas.DaTotalTemposFaltasAlunoAM_EF_TR_MT(IDMatricula, UtilService.CDateMinha(DataDia).Date, UtilService.CDateMinha(DataDia).Date, DataSituacao, 0, IDTurma)
                                If TotalFaltas = -1 Then
                                    TempoLectivo = 0
                                Else
                                    TempoLectivo = TotalFaltas
                                End If
                                ' With a threshold set, the day's absence rows are counted only
                                ' for the entitlement check. In this branch they do not reduce
                                ' TempoLectivo.
                                If NumeroFaltasPerdeDireitoSubsidio <> 0 Then
                                    Dim NumeroFaltasMatricula As Integer = 0

                                    For Each fRow As DataRow In Faltas.Tables(0).Select("Fk_Matricula = " & IDMatricula & "")
                                        If DataDia = UtilService.CDateMinha(CStr(fRow("DataFalta"))).ToShortDateString Then
                                            ' A row from a line whose situation is not 1 and that
                                            ' has a situation date counts only if the day is
                                            ' before that date. All other rows count.
                                            If (CInt(fRow("Fk_SituacaoMatricula")) <> 1 And fRow("DataSituacao") IsNot DBNull.Value) Then

                                                If (UtilService.CDateMinha(DataDia) < UtilService.CDateMinha(CStr(fRow("DataSituacao"))).Date) Then
                                                    NumeroFaltasMatricula = NumeroFaltasMatricula + 1
                                                End If
                                            Else
                                                NumeroFaltasMatricula = NumeroFaltasMatricula + 1
                                            End If

                                        End If

                                    Next
                                    If IncluirFaltasRecuperadas Then
                                        Dim HorasRecuperadasDia = 0
                                        ' Only the student's recovered hours dated on this day are
                                        ' subtracted from this one day's absence count.
                                        For Each mr As DTOMedidasCorretivasRecuperacao In (From a In ListMedidas Where a.fkMatricula = IDMatricula AndAlso a.DataMomento.Date = UtilService.CDateMinha(DataDia).Date)
                                            HorasRecuperadasDia = HorasRecuperadasDia + mr.RecupFaltas_Injust + mr.RecupFaltas_Justificadas
                                        Next
                                        NumeroFaltasMatricula = NumeroFaltasMatricula - HorasRecuperadasDia
                                    End If
                                    ' Example: with threshold 3, four absence rows that day and
                                    ' one recovered hour leave 3, which loses the entitlement for
                                    ' that day.
                                    If NumeroFaltasMatricula >= NumeroFaltasPerdeDireitoSubsidio Then
                                        PerdeDireito = True
                                    End If
                                Else
                                    ' Without a threshold, recovered hours are added to the day's
                                    ' time instead, unless the service returned -1.
                                    If IncluirFaltasRecuperadas AndAlso Not TotalFaltas = -1 Then
                                        Dim HorasRecuperadasDia = 0
                                        For Each mr As DTOMedidasCorretivasRecuperacao In (From a In ListMedidas Where a.fkMatricula = IDMatricula AndAlso a.DataMomento.Date = UtilService.CDateMinha(DataDia).ToShortDateString)
                                            HorasRecuperadasDia = HorasRecuperadasDia + mr.RecupFaltas_Injust + mr.RecupFaltas_Justificadas
                                        Next
                                        TempoLectivo += HorasRecuperadasDia
                                    End If


                                End If


                                ' The count is scaled by the caller's factor and rounded to two
                                ' places. For example, 4 × 0.75 gives 3.00.
                                Tempo = Math.Round(TempoLectivo * ValorFormulaParaMinutosTempoLectivo, 2)
                            Else

                                Dim DataEntradaNaTurma As Date
                                ' Lessons count only for enrolments with at least one kept offer.
                                ' Otherwise TempoTotalUnico stays 0, and absences can push the day
                                ' below zero.
                                If DictAlunosOfertas.ContainsKey(IDMatricula) Then

                                    Dim Matri = New Matricula(IDMatricula)

                                    ' Defaults to the day itself, so the entry-date test always
                                    ' passes when the enrolment has no DataMatricula.
                                    DataEntradaNaTurma = UtilService.CDateMinha(DataDia)

                                    If Matri.DataMatriculaHasValue Then
                                        DataEntradaNaTurma = Matri.DataMatricula
                                    End If

                                    For Each row As DataRow In DataSumarios.Tables(0).Rows

                                        ' Day matching compares DataDia with the summary date's
                                        ' short date string. It therefore depends on the current
                                        ' culture's short date format producing the same text as
                                        ' DataDia.
                                        If DataDia = UtilService.CDateMinha(CStr(row("DataSumario"))).ToShortDateString Then
                                            If UtilService.CDateMinha(DataDia) >= DataEntradaNaTurma Then
                                                ' For an offer logged as Inativo, the lesson counts
                                                ' once per matching log entry, and only before that
                                                ' entry's situation date. Any other lesson counts
                                                ' when its offer is 0 or one of the student's
                                                ' offers.
                                                If DictAlunosOfertasDataSituacao.ContainsKey(IDMatricula) Then
                                                    Dim ExisteNaSusp As Boolean = False
                                                    For j As Integer = 0 To DictAlunosOfertasDataSituacao(IDMatricula).Count - 1
                                                        Dim Lista = Split(DictAlunosOfertasDataSituacao(IDMatricula)(j), "#")
                                                        If CInt(row("FK_OfertaTurno")) = CInt(Lista(0)) Then
                                                            ExisteNaSusp = True
                                                            If UtilService.CDateMinha(DataDia) < UtilService.CDateMinha(Lista(1)) Then
                                                                TempoTotalUnico = TempoTotalUnico + 1
                                                            End If
                                                        End If
                                                    Next
                                                    If Not ExisteNaSusp And (CInt(row("FK_OfertaTurno")) = 0 Or DictAlunosOfertas(IDMatricula).Contains(CInt(row("FK_OfertaTurno")))) Then
                                                        TempoTotalUnico = TempoTotalUnico + 1
                                                    End If

                                                Else
                                                    If CInt(row("FK_OfertaTurno")) = 0 Or DictAlunosOfertas(IDMatricula).Contains(CInt(row("FK_OfertaTurno"))) Then
                                                        TempoTotalUnico = TempoTotalUnico + 1
                                                    End If

                                                End If
                                            End If
                                        End If
                                    Next


                                End If
                                ' Absences for the day are counted with the same situation-date
                                ' rule used for the entitlement count.
                                For Each fRow As DataRow In Faltas.Tables(0).Select("Fk_Matricula = " & IDMatricula & "")
                                    If DataDia = UtilService.CDateMinha(CStr(fRow("DataFalta"))).ToShortDateString Then
                                        If (CInt(fRow("Fk_SituacaoMatricula")) <> 1 And fRow("DataSituacao") IsNot DBNull.Value) Then
                                            If (UtilService.CDateMinha(DataDia) < UtilService.CDateMinha(CStr(fRow("DataSituacao"))).Date) Then
                                                TotalFaltas = TotalFaltas + 1
                                            End If
                                        Else
                                            TotalFaltas = TotalFaltas + 1
                                        End If

                                    End If

                                Next
                                ' Recovered hours dated on this day are subtracted from the
                                ' absences before they reduce the time.
                                If IncluirFaltasRecuperadas Then
                                    Dim HorasRecuperadasDia = 0
                                    For Each mr As DTOMedidasCorretivasRecuperacao In (From a In ListMedidas Where a.fkMatricula = IDMatricula AndAlso a.DataMomento.Date = UtilService.CDateMinha(DataDia).ToShortDateString)
                                        HorasRecuperadasDia = HorasRecuperadasDia + mr.RecupFaltas_Injust + mr.RecupFaltas_Justificadas
                                    Next
                                    TotalFaltas -= HorasRecuperadasDia
                                End If
                                ' Example: 6 lessons held for the student's offers, 2 absence rows
                                ' and 1 recovered hour give TotalFaltas 1 and TempoLectivo 5. With
                                ' factor 0.75, Tempo is 3.75.
                                TempoLectivo = TempoTotalUnico - TotalFaltas
                                ' Here the threshold is tested after the recovered hours have been
                                ' subtracted.
                                If NumeroFaltasPerdeDireitoSubsidio <> 0 AndAlso TotalFaltas >= NumeroFaltasPerdeDireitoSubsidio Then
                                    PerdeDireito = True
                                End If
                                Tempo = Math.Round(TempoLectivo * ValorFormulaParaMinutosTempoLectivo, 2)
                            End If
                            ' FCT hours are added unscaled in both branches. Continuing the
                            ' example, 2 FCT hours make 5.75.
                            If HorasTotalFCT.ContainsKey(UtilService.CDateMinha(DataDia).Date) Then
                                Tempo = Tempo + HorasTotalFCT(UtilService.CDateMinha(DataDia).Date)
                            End If
                            ListaTempos.Add(Tempo)
                            ' With MinimoHoras 5, that 5.75 counts as one more day to receive,
                            ' unless the entitlement was lost that day.
                            If Tempo >= MinimoHoras AndAlso Not PerdeDireito Then
                                DisciplinasAReceber = DisciplinasAReceber + 1
                            End If
                            ' The running total includes every non-blank day, even days past the
                            ' 23rd column.
                            somaHoraUltimoDiaMes = somaHoraUltimoDiaMes + Tempo
                        End If

                    Next

                    ' Only the first 23 day values fit the columns. IDAluno is filled with
                    ' FK_Aluno, not the enrolment ID used for the lookups above.
                    TabelaHorasAluno.Rows.Add(Aluno.FK_Aluno, Aluno.NomeAluno, ListaTempos(0), ListaTempos(1), ListaTempos(2), ListaTempos(3), ListaTempos(4), ListaTempos(5), ListaTempos(6), ListaTempos(7), ListaTempos(8), ListaTempos(9), ListaTempos(10), ListaTempos(11), ListaTempos(12), ListaTempos(13), ListaTempos(14), ListaTempos(15), ListaTempos(16), ListaTempos(17), ListaTempos(18), ListaTempos(19), ListaTempos(20), ListaTempos(21), ListaTempos(22), somaHoraUltimoDiaMes, DisciplinasAReceber)
            Next
            Return TabelaHorasAluno
        End Function
    End Class
End Namespace
