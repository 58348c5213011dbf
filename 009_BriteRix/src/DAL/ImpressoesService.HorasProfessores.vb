' Builds a report table of teaching time for one class and school year, split across three terms,
' with one row per teacher per subject and then one row per workplace-training (FCT) supervisor.
' Term date bounds come from the AnoLectivo record. The code first reads the class's curricular
' offerings, then runs raw SQL that counts lesson summaries per date and teacher. Each count is
' placed in the term whose range holds its date and converted to hours with the caller's factor.
' The FCT section follows the same path, using supervisor summaries and the FCT hours for the
' class's year within its three-class course.
Imports SubSonic

Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT

Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class ImpressoesService


    ''' <summary>
    ''' ValorFormulaParaMinutosTempoLectivo multiplies every per-term lesson count to give the H_
    ''' columns, so 10 counted lessons with a factor of 0.75 report 7.5. IDEscola is used only to
    ''' find the course's three classes.
    ''' </summary>
    Public Function ImprimirMapa102(ByVal IDEscola As Integer, ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable

        Dim Tbl As New DataTable

        Dim Service As New UtilService()

        Dim ListaMatrizCurricular As List(Of String) = New List(Of String)

        ' Column order is positional: both Rows.Add calls below pass thirteen values in exactly
        ' this order, so adding or moving a column means changing both calls.
        Tbl.Columns.Add("Componente", GetType(String))
        Tbl.Columns.Add("Disciplina", GetType(String))
        Tbl.Columns.Add("HorasPrevistas", GetType(Double))
        Tbl.Columns.Add("NIF", GetType(String))
        Tbl.Columns.Add("Formador", GetType(String))

        ' Interleaves the columns as T_1P, H_1P, T_2P, H_2P, T_3P, H_3P, matching the argument
        ' order used when rows are added.
        For bi As Integer = 1 To 3
            Tbl.Columns.Add("T_" & bi & "P", GetType(Double))
            Tbl.Columns.Add("H_" & bi & "P", GetType(Double))
        Next
        Tbl.Columns.Add("T_Total", GetType(Double))
        Tbl.Columns.Add("H_Total", GetType(Double))

        ' Loads the school-year record whose Ano column equals the AnoLectivo argument.
        Dim AnoLect As New Global.BriteRix.DAL.AnoLectivo(Global.BriteRix.DAL.AnoLectivo.Columns.Ano, AnoLectivo)
        Dim TempoPeriodo1Inicio As Date
        Dim TempoPeriodo1Fim As Date
        Dim TempoPeriodo2Inicio As Date
        Dim TempoPeriodo2Fim As Date
        Dim TempoPeriodo3Inicio As Date
        Dim TempoPeriodo3Fim As Date

        ' A bound with no stored value stays at the default Date, which the check below treats as
        ' missing.
        If AnoLect.P1DataInicioHasValue = True Then
            TempoPeriodo1Inicio = AnoLect.P1DataInicio
        End If

        If AnoLect.P1DataFimHasValue = True Then
            TempoPeriodo1Fim = AnoLect.P1DataFim
        End If

        If AnoLect.P2DataInicioHasValue = True Then
            TempoPeriodo2Inicio = AnoLect.P2DataInicio
        End If

        If AnoLect.P2DataFimHasValue = True Then
            TempoPeriodo2Fim = AnoLect.P2DataFim
        End If

        If AnoLect.P3DataInicioHasValue = True Then
            TempoPeriodo3Inicio = AnoLect.P3DataInicio
        End If

        If AnoLect.P3DataFimHasValue = True Then
            TempoPeriodo3Fim = AnoLect.P3DataFim
        End If

        ' If any of the six bounds is missing, the caller gets a table that has all its columns
        ' but no rows, because terms cannot be assigned without complete ranges.
        If TempoPeriodo1Inicio = Nothing Or _
            TempoPeriodo1Fim = Nothing Or _
            TempoPeriodo2Inicio = Nothing Or _
            TempoPeriodo2Fim = Nothing Or _
            TempoPeriodo3Inicio = Nothing Or _
            TempoPeriodo3Fim = Nothing Then Return Tbl


        ' Offerings for the class with a positive workload, excluding discipline id 323, ordered
        ' by curriculum-matrix order. This order sets the order of the curricular rows in the
        ' output.
        Dim DataSDisciplinas As DataSet = DB.Select(ComponenteFormacao.Columns.Designacao, Disciplina.Columns.NomeExtenso, OfertaCurricular.Columns.CargaHoraria, OfertaCurricular.Columns.Pk_OfertaCurricular) _
                                            .From(Disciplina.Schema) _
                                            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                            .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                            .InnerJoin(OfertaCurricular.Fk_DistribuicaoCurricularColumn, DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn) _
                                            .InnerJoin(ComponenteFormacao.Pk_ComponenteFormacaoColumn, MatrizCurricular.Fk_ComponenteFormacaoColumn) _
                                            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                            .And(MatrizCurricular.Columns.Fk_Disciplina).IsNotEqualTo(323) _
                                            .And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
                                            .OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet()

        Dim DataSProfessores As DataSet

        Dim ListaSumarioProfessor As List(Of Integer)


        For Each rowDisciplina As DataRow In DataSDisciplinas.Tables(0).Rows


            ' Each result row holds one teacher's number of summaries on one date for this
            ' offering and class. IDs are concatenated as integers, and a missing offering key
            ' falls back to 0, which matches no offering.
            Dim strSQL As String = "SELECT COUNT(" & ProfessorSumario.Columns.Pk_ProfessorSumario & ") AS Tempos, " & _
                                      Tables.ProfessorSumario & _
                                      "." & _
                                      ProfessorSumario.Columns.DataSumario & _
                                      ", " & ProfessorSumario.Columns.Fk_Professor & _
                                      " FROM " & Tables.ProfessorSumario & " INNER JOIN " & _
                                      Tables.DistribuicaoModulo & " ON " & _
                                      Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_DistribuicaoModulo & " = " & _
                                       Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Pk_DistribuicaoModulo & " WHERE " & _
                                        Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & " AND " & _
                                        Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " = " & DataRows.Try(rowDisciplina, "PK_OfertaCurricular", 0) & _
                                      " GROUP BY " & _
                                        Tables.ProfessorSumario & "." & ProfessorSumario.Columns.DataSumario & ", " & _
                        ProfessorSumario.Columns.Fk_Professor

            ' Runs on the SubSonicProvider default connection through UtilService and replaces the
            ' previous offering's results.
            DataSProfessores = Service.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

            ' Distinct teacher ids found in this offering's summaries.
            ListaSumarioProfessor = DataSProfessores.Tables(0).Distinct(ProfessorSumario.Columns.Fk_Professor).ToList

            ' Loads all teachers for the offering in one query instead of one query per row. An
            ' empty id list is replaced by {0} so the IN clause always receives a list.
            Dim ListaProfessores As List(Of Professor) = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(ListaSumarioProfessor.Count = 0, (New Integer() {0}).ToList, ListaSumarioProfessor)).Load().GetList()

            For Each ProfessorRow As DataRow In DataSProfessores.Tables(0).Rows

                ' Defaults are used when the summary row has no teacher id: NIF "0" and a blank
                ' name.
                Dim NIFProf As String = "0"
                Dim NomeProf As String = ""
                Dim IDPr As Integer = DataRows.Try(ProfessorRow, ProfessorSumario.Columns.Fk_Professor, 0)

                If IDPr <> 0 Then

                    Dim fnd As Professor = ListaProfessores.Find(Function(s) s.Pk_Professor = IDPr)
                    NIFProf = fnd.NumeroContribuinte
                    NomeProf = fnd.Nome

                End If

                ' The result set has one row per date, so this key (teacher name, subject,
                ' component) makes only the first row per teacher create a table row. The inner
                ' loop then totals all of that teacher's dates at once.
                Dim ProfID As String = NomeProf & "#" & CStr(rowDisciplina("NomeExtenso")) & "#" & CStr(rowDisciplina("Designacao"))

                If ListaMatrizCurricular.Contains(ProfID) = False Then

                    Dim Tempos1P As Double = 0
                    Dim NumeroHoras1P As Double = 0

                    Dim Tempos2P As Double = 0
                    Dim NumeroHoras2P As Double = 0

                    Dim Tempos3P As Double = 0
                    Dim NumeroHoras3P As Double = 0

                    Dim TemposTotal As Double = 0
                    Dim TemposXforHorasTotal As Double = 0

                    ' Selects all of this offering's date rows for the current teacher, whichever
                    ' row triggered the call.
                    For Each rwProfessorSumario As DataRow In DataSProfessores.Tables(0).Select("Fk_Professor = " & IDPr & "")

                        ' A null date falls back to 1900-01-01, which is counted only if a term
                        ' range contains it. Truncating with .Date compares whole days against the
                        ' term bounds.
                        Dim DataSumarioProfessor As Date = DataRows.Try(rwProfessorSumario, "DataSumario", New Date(1900, 1, 1)).Date

                        ' Both ends are inclusive. Because of the ElseIf chain, a date that lies
                        ' in overlapping ranges goes to the earliest matching term, and a date
                        ' outside all three ranges is not counted.
                        If DataSumarioProfessor >= TempoPeriodo1Inicio And DataSumarioProfessor <= TempoPeriodo1Fim Then

                            Tempos1P += CInt(rwProfessorSumario.Item("Tempos"))

                        ElseIf DataSumarioProfessor >= TempoPeriodo2Inicio And DataSumarioProfessor <= TempoPeriodo2Fim Then

                            Tempos2P += CInt(rwProfessorSumario.Item("Tempos"))

                        ElseIf DataSumarioProfessor >= TempoPeriodo3Inicio And DataSumarioProfessor <= TempoPeriodo3Fim Then

                            Tempos3P += CInt(rwProfessorSumario.Item("Tempos"))

                        End If

                    Next

                    ' Hours are rounded to two decimals per term. For example, 7 lessons with a
                    ' factor of 0.8333 give 5.8331, which becomes 5.83.
                    NumeroHoras1P = Math.Round(Tempos1P * ValorFormulaParaMinutosTempoLectivo, 2)
                    NumeroHoras2P = Math.Round(Tempos2P * ValorFormulaParaMinutosTempoLectivo, 2)
                    NumeroHoras3P = Math.Round(Tempos3P * ValorFormulaParaMinutosTempoLectivo, 2)

                    ' The hour total adds the already-rounded term values, so it can differ by a
                    ' cent from rounding the total count times the factor.
                    TemposTotal = Math.Round(Tempos1P + Tempos2P + Tempos3P, 2)
                    TemposXforHorasTotal = Math.Round(NumeroHoras1P + NumeroHoras2P + NumeroHoras3P, 2)

                    ' Adds the curricular row, with the component designation prefixed by a fixed
                    ' label and HorasPrevistas taken from the offering's CargaHoraria.
                    Tbl.Rows.Add("Componente de Formação " & CStr(rowDisciplina("Designacao")), CStr(rowDisciplina("NomeExtenso")), CDbl(rowDisciplina("CargaHoraria")), NIFProf, NomeProf, Tempos1P, NumeroHoras1P, Tempos2P, _
                                 NumeroHoras2P, Tempos3P, NumeroHoras3P, TemposTotal, TemposXforHorasTotal)

                    ' Recording the key makes the remaining date rows for this teacher and subject
                    ' skip row creation.
                    ListaMatrizCurricular.Add(ProfID)

                End If

            Next

        Next

        ' Stays 0 when no FCT workload entry is returned or the class is not one of the three.
        Dim HoraFCTPorAno As Double = 0

        ' Items 0 to 2 are read directly, so the list must hold at least three class ids. Their
        ' positions decide which year's FCT hours apply.
        Dim ListaTurma3Anos As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(IDTurma, IDEscola)
        Dim IDTurma_1 As Integer = ListaTurma3Anos.Item(0)
        Dim IDTurma_2 As Integer = ListaTurma3Anos.Item(1)
        Dim IDTurma_3 As Integer = ListaTurma3Anos.Item(2)

        Dim ListaCargasHoriasFCT As List(Of DTODisciplinasCurso) = ServicoCurso.DaCargaHorariaDisciplinaFCT(IDTurma_1, IDTurma_2, IDTurma_3)
        ' Each item overwrites HoraFCTPorAno, so with several entries the last one that matches
        ' wins.
        For Each it As DTODisciplinasCurso In ListaCargasHoriasFCT
            If IDTurma = IDTurma_1 Then

                HoraFCTPorAno = it.Horas1Ano

            ElseIf IDTurma = IDTurma_2 Then

                HoraFCTPorAno = it.Horas2Ano

            ElseIf IDTurma = IDTurma_3 Then

                HoraFCTPorAno = it.Horas3Ano

            End If


        Next

        ' Counts FCT-type supervisor summaries per date and supervising teacher, limited to FCT
        ' enrolments in this class.
        Dim strSQLFCT As String = "SELECT  COUNT(" & SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno & _
                                    ") AS Tempos, " & Tables.SumarioOrientadorAluno & "." & SumarioOrientadorAluno.Columns.DataSumario & _
                                    ", " & MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador & " FROM " & Tables.SumarioOrientadorAluno & " INNER JOIN " & _
                                       Tables.MatriculaAlunoFCT & " ON " & SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT & " = " & _
                                       MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " WHERE (" & Tables.MatriculaAlunoFCT & "." & _
                                       MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & Tables.SumarioOrientadorAluno & "." & _
                                       SumarioOrientadorAluno.Columns.TipoSumario & " = 'FCT') GROUP BY " & Tables.SumarioOrientadorAluno & "." & _
                                       SumarioOrientadorAluno.Columns.DataSumario & ", " & MatriculaAlunoFCT.Fk_ProfessorOrientadorColumn.QualifiedName


        ' Reuses the DataSDisciplinas variable, because the curricular results are no longer
        ' needed.
        DataSDisciplinas = Service.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQLFCT)

        Dim ListaSumarioProfOrientador As List(Of Integer) = DataSDisciplinas.Tables(0).Distinct(MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador).ToList

        ' Applies the same single-query load with the {0} guard, this time for supervising
        ' teachers.
        Dim ListaProfOrientadores As List(Of Professor) = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(ListaSumarioProfOrientador.Count = 0, (New Integer() {0}).ToList, ListaSumarioProfOrientador)).Load().GetList()

        ' Supervisor rows are appended in name order after all curricular rows.
        Dim ListaProfOrientadoresOrdernada = From j In ListaProfOrientadores
                                Order By j.Nome

        For Each rwProfessorOrientador As Professor In ListaProfOrientadoresOrdernada

            Dim Tempos1P As Double = 0
            Dim NumeroHoras1P As Double = 0

            Dim Tempos2P As Double = 0
            Dim NumeroHoras2P As Double = 0

            Dim Tempos3P As Double = 0
            Dim NumeroHoras3P As Double = 0

            Dim TemposTotal As Double = 0
            Dim TemposXforHorasTotal As Double = 0
            Dim NumeroContribuinte As String = "0"
            Dim Nome As String = ""

            ' NIF and name are copied from the loaded teacher inside this loop, so they stay "0"
            ' and blank if no summary row matches that teacher.
            For Each rwProfOrientador As DataRow In DataSDisciplinas.Tables(0).Select("Fk_ProfessorOrientador = " & rwProfessorOrientador.Pk_Professor & "")

                NumeroContribuinte = rwProfessorOrientador.NumeroContribuinte
                Nome = rwProfessorOrientador.Nome

                ' The term bucketing and rounding here match the curricular section exactly.
                Dim DataSumarioProfessor As Date = DataRows.Try(rwProfOrientador, "DataSumario", New Date(1900, 1, 1)).Date

                If DataSumarioProfessor >= TempoPeriodo1Inicio And DataSumarioProfessor <= TempoPeriodo1Fim Then

                    Tempos1P += CInt(rwProfOrientador.Item("Tempos"))

                ElseIf DataSumarioProfessor >= TempoPeriodo2Inicio And DataSumarioProfessor <= TempoPeriodo2Fim Then

                    Tempos2P += CInt(rwProfOrientador.Item("Tempos"))

                ElseIf DataSumarioProfessor >= TempoPeriodo3Inicio And DataSumarioProfessor <= TempoPeriodo3Fim Then

                    Tempos3P += CInt(rwProfOrientador.Item("Tempos"))

                End If

            Next

            NumeroHoras1P = Math.Round(Tempos1P * ValorFormulaParaMinutosTempoLectivo, 2)
            NumeroHoras2P = Math.Round(Tempos2P * ValorFormulaParaMinutosTempoLectivo, 2)
            NumeroHoras3P = Math.Round(Tempos3P * ValorFormulaParaMinutosTempoLectivo, 2)

            TemposTotal = Math.Round(Tempos1P + Tempos2P + Tempos3P, 2)
            TemposXforHorasTotal = Math.Round(NumeroHoras1P + NumeroHoras2P + NumeroHoras3P, 2)
            ' Adds one row per supervisor, with no subject name and the year's FCT hours as
            ' HorasPrevistas.
            Tbl.Rows.Add("Formação em Contexto de Trabalho ", "", HoraFCTPorAno, NumeroContribuinte, Nome, Tempos1P, NumeroHoras1P, Tempos2P, _
                                 NumeroHoras2P, Tempos3P, NumeroHoras3P, TemposTotal, TemposXforHorasTotal)

        Next


        ' The table holds the curricular rows first, then the FCT rows.
        Return Tbl

    End Function

End Class

End Namespace
