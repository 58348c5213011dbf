' Builds a table for one student enrolment in one class, with one row per enrolment line and
' discipline holding planned and given lesson counts for the chosen terms, followed by extra rows
' for curriculum additions. Both public methods run the same pipeline. A grouped join query fixes
' the rows, and PrevistasDada and AdicaoCurriculoAluno records are fetched in bulk. Each row is
' then filled in memory from those collections and from class-wide totals supplied by
' ProfessorService. The methods differ only in where an enrolment line's planned count comes from.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class MatriculasNovoLayoutService

#Region "Aulas Previstas"


        ''' <summary>
        ''' Given lessons come from summary counts when usaSumarios is set, and otherwise from
        ''' stored PrevistasDada records; planned lessons come from CalculadorDePrevistas per-term
        ''' values. dataInicio and dataTermo only bound the summary totals.
        ''' </summary>
        Public Function DaAulasPrevistasEDadasAlunoDisciplinas(pkMatricula As Integer, pksDisciplina As IEnumerable(Of Integer), lPeriodos As List(Of Integer), usaSumarios As Boolean, pkTurma As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            ' GroupBy on all four selected columns makes each combination of enrolment line,
            ' discipline, shift offer and option group appear once, even when the joins repeat it.
            ' Only lines of the given enrolment whose curricular offer belongs to pkTurma and
            ' whose discipline is in pksDisciplina are kept.
            Dim dt As DataTable = DB.Select(New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy)).From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(MatrizCurricular.Columns.Fk_Disciplina).In(pksDisciplina).
                And(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
                ExecuteDataSet().Tables(0)

            ' Loaded once for all rows and filtered per row in memory below; the Periodo filter
            ' keeps terms absent from lPeriodos from contributing given lessons.
            Dim previstasDadasCollection = DB.Select().From(PrevistasDada.Schema).
                Where(PrevistasDada.Columns.Fk_LinhaMatricula).In(dt.Distinct(Of Integer)("Pk_LinhaMatricula")).
                And(PrevistasDada.Columns.Periodo).In(lPeriodos).ExecuteAsCollection(Of PrevistasDadaCollection)()

            ' Additions are matched on enrolment and discipline only, with no class or term
            ' filter; terms are chosen later from the per-term columns.
            Dim adicoesCollection = DB.Select().From(AdicaoCurriculoAluno.Schema).
                        Where(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplina).
                        And(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteAsCollection(Of AdicaoCurriculoAlunoCollection)()

            ' Column order matters because rows added for additions pass values by position, so
            ' these two columns must stay fifth and sixth, after the four query columns.
            dt.Columns.Add("AulasPrevistas", GetType(Integer))
            dt.Columns.Add("AulasDadas", GetType(Integer))
            dt.AcceptChanges()

            Dim srvProf As New ProfessorService
            ' Class-wide totals for the date range; the loop picks the rows that belong to each
            ' line's discipline, option group and shift offer.
            Dim dtTotalAulas = srvProf.DaTotalAulasDadasDisciplinasTurma(pksDisciplina.ToList(), pkTurma, dataInicio, dataTermo)

            For Each row As DataRow In dt.Rows
                Dim pkLinhaMatricula As Integer = row("Pk_LinhaMatricula")
                Dim previstasDadas = previstasDadasCollection.Where(Function(x) x.Fk_LinhaMatricula = pkLinhaMatricula)

                ' With summaries on, stored given counts are ignored even when records exist, and
                ' a line with no matching total rows gets 0.
                If usaSumarios Then
                    Dim pkOfertaTurno As Integer = row("Pk_OfertaTurno")
                    ' Builds a DataTable.Select filter such as "Fk_Disciplina = 12 AND
                    ' Fk_GrupoOpcaoDisciplinar = 0", passing 0 as the fallback value to
                    ' DataRows.Try for either column; the shift offer is matched afterwards in
                    ' LINQ.
                    Dim linhasTotais = dtTotalAulas.Select("Fk_Disciplina = " & DataRows.Try(row, "Fk_Disciplina", 0) & " AND Fk_GrupoOpcaoDisciplinar = " & DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0))

                    ' Example: two total rows for offer 40 with NSumarios 18 and 20 give
                    ' AulasDadas = 38.
                    row("AulasDadas") = linhasTotais.Where(Function(x) x("Fk_OfertaTurno") = pkOfertaTurno).Sum(Function(x) DataRows.Try(x, "NSumarios", 0))
                ElseIf previstasDadas.Count > 0 Then
                    ' Without summaries and without records, AulasDadas stays null here.
                    row("AulasDadas") = previstasDadas.Sum(Function(x) x.AulasDadas)
                End If

                ' Planned lessons are filled only when the line has at least one stored record for
                ' the chosen terms, so a line with none keeps a null AulasPrevistas until the end
                ' of the method.
                If previstasDadas.Count > 0 Then
                    ' Per-term planned values are looked up by enrolment line, independent of the
                    ' stored records counted above.
                    Dim prevista = CalculadorDePrevistas.GetPrevistaPorIdLinhaMatricula(pkLinhaMatricula)

                    Dim previstas = 0
                    ' Only terms 1, 2 and 3 are recognised, so any other value in lPeriodos adds
                    ' nothing. Example: lPeriodos {1, 3} with Previstas1P 30 and Previstas3P 28
                    ' gives 58.
                    If lPeriodos.Contains(1) Then previstas += prevista.Previstas1P
                    If lPeriodos.Contains(2) Then previstas += prevista.Previstas2P
                    If lPeriodos.Contains(3) Then previstas += prevista.Previstas3P

                    row.Item("AulasPrevistas") = previstas
                End If
            Next

#Region "Adições Avulso"
            ' Each discipline that has additions gets one extra row with zero key columns; a
            ' discipline listed twice in pksDisciplina gets two such rows.
            For Each pkDisciplina In pksDisciplina
                Dim adicoes = adicoesCollection.Where(Function(x) x.Fk_Disciplina = pkDisciplina)
                If adicoes.Count = 0 Then Continue For

                Dim AulasDadas = 0, AulasPrevistas = 0
                If lPeriodos.Contains(1) Then
                    AulasDadas += adicoes.Sum(Function(x) x.AulasDadas1P)
                    AulasPrevistas += adicoes.Sum(Function(x) x.AulasPrevistas1P)
                End If
                If lPeriodos.Contains(2) Then
                    AulasDadas += adicoes.Sum(Function(x) x.AulasDadas2P)
                    AulasPrevistas += adicoes.Sum(Function(x) x.AulasPrevistas2P)
                End If
                If lPeriodos.Contains(3) Then
                    AulasDadas += adicoes.Sum(Function(x) x.AulasDadas3P)
                    AulasPrevistas += adicoes.Sum(Function(x) x.AulasPrevistas3P)
                End If

                ' Values follow the column order: line, discipline, shift offer, option group,
                ' planned, given.
                dt.Rows.Add(0, pkDisciplina, 0, 0, AulasPrevistas, AulasDadas)
            Next
#End Region

            ' Marks the added rows as unchanged before UnNullify runs and the table is returned.
            dt.AcceptChanges()
            dt.UnNullify()
            Return dt
        End Function

        ''' <summary>
        ''' Same pipeline as DaAulasPrevistasEDadasAlunoDisciplinas, except that planned lessons are
        ''' summed from the stored PrevistasDada records rather than taken from
        ''' CalculadorDePrevistas, so they follow the term filter of the bulk query.
        ''' </summary>
        Public Function DaAulasPrevistasEDadasAlunoDisciplinasProfij(pkMatricula As Integer, pksDisciplina As IEnumerable(Of Integer), lPeriodos As List(Of Integer), usaSumarios As Boolean, pkTurma As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            Dim dt As DataTable = DB.Select(New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy)).From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(MatrizCurricular.Columns.Fk_Disciplina).In(pksDisciplina).
                And(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
                ExecuteDataSet().Tables(0)

            Dim previstasDadasCollection = DB.Select().From(PrevistasDada.Schema).
                Where(PrevistasDada.Columns.Fk_LinhaMatricula).In(dt.Distinct(Of Integer)("Pk_LinhaMatricula")).
                And(PrevistasDada.Columns.Periodo).In(lPeriodos).ExecuteAsCollection(Of PrevistasDadaCollection)()

            Dim adicoesCollection = DB.Select().From(AdicaoCurriculoAluno.Schema).
                        Where(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplina).
                        And(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteAsCollection(Of AdicaoCurriculoAlunoCollection)()

            dt.Columns.Add("AulasPrevistas", GetType(Integer))
            dt.Columns.Add("AulasDadas", GetType(Integer))
            dt.AcceptChanges()

            Dim srvProf As New ProfessorService
            Dim dtTotalAulas = srvProf.DaTotalAulasDadasDisciplinasTurma(pksDisciplina.ToList(), pkTurma, dataInicio, dataTermo)

            For Each row As DataRow In dt.Rows
                Dim pkLinhaMatricula As Integer = row("Pk_LinhaMatricula")
                Dim previstasDadas = previstasDadasCollection.Where(Function(x) x.Fk_LinhaMatricula = pkLinhaMatricula)

                ' Given lessons are computed exactly as in the first method.
                If usaSumarios Then
                    Dim pkOfertaTurno As Integer = row("Pk_OfertaTurno")
                    Dim linhasTotais = dtTotalAulas.Select("Fk_Disciplina = " & DataRows.Try(row, "Fk_Disciplina", 0) & " AND Fk_GrupoOpcaoDisciplinar = " & DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0))

                    row("AulasDadas") = linhasTotais.Where(Function(x) x("Fk_OfertaTurno") = pkOfertaTurno).Sum(Function(x) DataRows.Try(x, "NSumarios", 0))
                ElseIf previstasDadas.Count > 0 Then
                    row("AulasDadas") = previstasDadas.Sum(Function(x) x.AulasDadas)
                End If

                ' Lines without stored records keep a null planned count.
                If previstasDadas.Count > 0 Then


                    ' Planned counts of all matching records are summed over the chosen terms.
                    ' With terms 1 and 2 chosen, both records count.
                    Dim previstas As Double = previstasDadas.Sum(Function(x) x.AulasPrevistas)
                    row.Item("AulasPrevistas") = previstas
                End If
            Next

#Region "Adições Avulso"
            ' Additions get the same per-term sums and zero keys as in the first method.
            For Each pkDisciplina In pksDisciplina
                Dim adicoes = adicoesCollection.Where(Function(x) x.Fk_Disciplina = pkDisciplina)
                If adicoes.Count = 0 Then Continue For

                Dim AulasDadas = 0, AulasPrevistas = 0
                If lPeriodos.Contains(1) Then
                    AulasDadas += adicoes.Sum(Function(x) x.AulasDadas1P)
                    AulasPrevistas += adicoes.Sum(Function(x) x.AulasPrevistas1P)
                End If
                If lPeriodos.Contains(2) Then
                    AulasDadas += adicoes.Sum(Function(x) x.AulasDadas2P)
                    AulasPrevistas += adicoes.Sum(Function(x) x.AulasPrevistas2P)
                End If
                If lPeriodos.Contains(3) Then
                    AulasDadas += adicoes.Sum(Function(x) x.AulasDadas3P)
                    AulasPrevistas += adicoes.Sum(Function(x) x.AulasPrevistas3P)
                End If

                dt.Rows.Add(0, pkDisciplina, 0, 0, AulasPrevistas, AulasDadas)
            Next
#End Region

            dt.AcceptChanges()
            dt.UnNullify()
            Return dt
        End Function


#End Region

    End Class
End Namespace
