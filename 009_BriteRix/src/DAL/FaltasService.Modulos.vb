' Builds the curricular module ids tied to one enrolment's absences in one subject, training
' component and date range, by matching each absence to a teacher's summary for the same day and
' time slot. Two raw SQL queries are run one after the other, and their rows are appended to a
' single list. Each query starts from a SubSonic-generated select-and-join statement and then has
' more join, filter, grouping and ordering text concatenated onto it. The first query matches
' summaries on the enrolment's shift offer. The second matches summaries whose shift offer is 0
' and whose class equals IDTurma.
Imports SubSonic

Namespace DAL
Partial Public Class FaltasService

    ''' <summary>
    ''' Returns one entry per grouped row from both queries, so a module id repeats once for each
    ''' distinct absence date and time slot, and may also appear once from each query. IDTurma is
    ''' used only by the second query. LTipoFaltas must not be Nothing, because its Count is read
    ''' directly.
    ''' </summary>
    Public Function DaListaModulosFaltasAlunoDisciplina(ByVal IDTurma As Integer, ByVal IDMatricula As Integer, ByVal IDDisciplina As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal LTipoFaltas As List(Of Integer), ByVal IDComponenteFormacao As Integer) As List(Of Integer)

        Dim DsResultados As New DataSet
        Dim objListaResultado As New List(Of Integer)
        Dim strQuery As String = ""

        ' The IN list is seeded with 0 so that it is valid SQL even when LTipoFaltas is empty. In
        ' that case it becomes "(0)". For the types {2, 5} it becomes "(0, 2, 5)", so 0 is always
        ' among the accepted absence types.
        Dim StrTiposFaltas As String = "(0"

        For i As Integer = 0 To LTipoFaltas.Count - 1
            StrTiposFaltas = StrTiposFaltas & ", " & LTipoFaltas.Item(i)
        Next

        StrTiposFaltas += ")"

        ' retornando os modulos pelas faltas do professor
        strQuery = DB.Select(DistribuicaoModulo.Columns.Fk_ModuloCurricular).From(LinhaMatriculaFaltum.Schema) _
                                                                        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                                                                        .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                                                                        .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                                                                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement()

        ' The generated statement ends after its last join, so raw join text can be appended here.
        ' Joins that follow refer to LinhaMatriculaModulo, so this one must come before them.
        strQuery += "INNER JOIN " + Tables.LinhaMatriculaModulo + " ON " + Tables.LinhaMatricula + "." + LinhaMatricula.Columns.Pk_LinhaMatricula + " = " + Tables.LinhaMatriculaModulo + "." + LinhaMatriculaModulo.Columns.Fk_LinhaMatricula + " "

        ' A summary is matched on the same distributed module, the same shift offer and a summary
        ' date equal to the absence date. This ties each absence to a lesson actually logged for
        ' that day.
        strQuery += "INNER JOIN " + Tables.ProfessorSumario + _
                    " ON " + Tables.LinhaMatriculaModulo + "." + LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo + _
                        " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_DistribuicaoModulo + _
                            " AND " + Tables.OfertaTurno + "." + OfertaTurno.Columns.Pk_OfertaTurno + _
                                " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_OfertaTurno + _
                                    " AND " + Tables.LinhaMatriculaFaltum + "." + LinhaMatriculaFaltum.Columns.DataFalta + _
                                        " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.DataSumario + _
                                                            " "

        ' Begins with AND, not a new JOIN, so these subject and class conditions extend the
        ' ProfessorSumario ON clause above. The trailing space from the previous fragment keeps
        ' the SQL tokens apart.
        strQuery += "AND " + Tables.MatrizCurricular + "." + MatrizCurricular.Columns.Fk_Disciplina + _
                                                    " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_Disciplina + _
                                                        " AND " + Tables.OfertaCurricular + "." + OfertaCurricular.Columns.Fk_Turma + _
                                                            " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_Turma + " "

        ' The module distribution must match both the enrolment's module row and the curricular
        ' offer. This is what restricts the selected Fk_ModuloCurricular to the offer the
        ' enrolment belongs to.
        strQuery += "INNER JOIN " + Tables.DistribuicaoModulo + _
                    " ON " + Tables.LinhaMatriculaModulo + "." + LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo + _
                        " = " + Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.Pk_DistribuicaoModulo + _
                            " AND " + Tables.OfertaCurricular + "." + OfertaCurricular.Columns.Pk_OfertaCurricular + _
                                " = " + Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.Fk_OfertaCurricular + _
                                                    " "

        ' Links the absence's time slot number to the school-year time slot referenced by the
        ' summary. An absence therefore counts only if the summary covers the same slot on that
        ' date. This join refers to ProfessorSumario, so it has to stay after that join.
        strQuery += "INNER JOIN " + Tables.AnoLectivoTempoLectivo + _
                    " ON " + Tables.TempoTipoFaltum + "." + TempoTipoFaltum.Columns.Tempo + _
                        " = " + Tables.AnoLectivoTempoLectivo + "." + AnoLectivoTempoLectivo.Columns.Tempo + _
                            " AND " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_TempoLectivo + _
                                                            " = " + Tables.AnoLectivoTempoLectivo + "." + AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo + _
                                                                                            " "

        ' Dates are sent as dd-MM-yyyy text and converted with SQL Server style 105, which reads
        ' that same day-month-year layout. Only the date part of DataInicio and DataFim is used,
        ' and BETWEEN includes both ends.
        strQuery &= "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatricula & ")" & _
                        " AND (" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ")" & _
                        " AND (" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ")" & _
                        " AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105)" & _
                                " AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "

        ' Filters the absence type on the time-slot row, using the list built at the top.
        strQuery += "AND (" + TempoTipoFaltum.Columns.Fk_TipoFalta + " IN " + StrTiposFaltas + ") "

        ' Grouping by date, module and time slot collapses duplicate join rows into one row per
        ' distinct slot. For example, two absent slots on one day in module 7 give two rows, while
        ' one slot joined to several matching rows gives one.
        strQuery += "GROUP BY " + LinhaMatriculaFaltum.Columns.DataFalta + ", " + DistribuicaoModulo.Columns.Fk_ModuloCurricular + _
                        ", " + Tables.TempoTipoFaltum + "." + TempoTipoFaltum.Columns.Tempo + " "

        ' Ordering by absence date is the order in which this query's ids are added to the list.
        strQuery += "ORDER BY " + LinhaMatriculaFaltum.Columns.DataFalta + " "

        ' Runs the finished text on the connection string of the "SubSonicProvider" data service
        ' and reads its first result table.
        DsResultados = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strQuery)

        ' The column is read by its literal name, which must match the single column selected by
        ' the generated statement.
        For Each objLinha As DataRow In DsResultados.Tables(0).Rows
            objListaResultado.Add(objLinha("Fk_ModuloCurricular"))
        Next

        ' retornando os modulos pelas faltas do professor titular
        strQuery = DB.Select(DistribuicaoModulo.Columns.Fk_ModuloCurricular).From(LinhaMatriculaFaltum.Schema) _
                                                                        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                                                                        .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                                                                        .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                                                                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement()

        ' This second query repeats the first, except that the summary is not matched on the
        ' enrolment's shift offer. That condition is replaced by the filters in the WHERE clause
        ' below.
        strQuery += "INNER JOIN " + Tables.LinhaMatriculaModulo + " ON " + Tables.LinhaMatricula + "." + LinhaMatricula.Columns.Pk_LinhaMatricula + " = " + Tables.LinhaMatriculaModulo + "." + LinhaMatriculaModulo.Columns.Fk_LinhaMatricula + " "

        strQuery += "INNER JOIN " + Tables.ProfessorSumario + _
                    " ON " + Tables.LinhaMatriculaModulo + "." + LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo + _
                        " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_DistribuicaoModulo + _
                            " AND " + Tables.LinhaMatriculaFaltum + "." + LinhaMatriculaFaltum.Columns.DataFalta + _
                                " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.DataSumario + _
                                                            " "

        strQuery += "AND " + Tables.MatrizCurricular + "." + MatrizCurricular.Columns.Fk_Disciplina + _
                                                    " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_Disciplina + _
                                                        " AND " + Tables.OfertaCurricular + "." + OfertaCurricular.Columns.Fk_Turma + _
                                                            " = " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_Turma + " "


        strQuery += "INNER JOIN " + Tables.DistribuicaoModulo + _
                    " ON " + Tables.LinhaMatriculaModulo + "." + LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo + _
                        " = " + Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.Pk_DistribuicaoModulo + _
                            " AND " + Tables.OfertaCurricular + "." + OfertaCurricular.Columns.Pk_OfertaCurricular + _
                                " = " + Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.Fk_OfertaCurricular + _
                                                    " "

        strQuery += "INNER JOIN " + Tables.AnoLectivoTempoLectivo + _
                    " ON " + Tables.TempoTipoFaltum + "." + TempoTipoFaltum.Columns.Tempo + _
                        " = " + Tables.AnoLectivoTempoLectivo + "." + AnoLectivoTempoLectivo.Columns.Tempo + _
                            " AND " + Tables.ProfessorSumario + "." + ProfessorSumario.Columns.Fk_TempoLectivo + _
                                                            " = " + Tables.AnoLectivoTempoLectivo + "." + AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo + _
                                                                                            " "

        ' Here the summary must carry a shift offer of 0 and belong to class IDTurma, rather than
        ' share the enrolment's shift offer as in the first query. The remaining conditions are
        ' the same as in the first query.
        strQuery &= "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatricula & ")" & _
                        " AND (" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ")" & _
                        " AND (" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ")" & _
                        " AND (" & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_OfertaTurno & " = 0)" & _
                        " AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105)" & _
                                " AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105))" & _
                        " AND (" & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "

        strQuery += "AND (" + TempoTipoFaltum.Columns.Fk_TipoFalta + " IN " + StrTiposFaltas + ") "

        ' The extra blank string only adds a space and does not change the grouping, which is the
        ' same date, module and time slot as before.
        strQuery += "GROUP BY " + LinhaMatriculaFaltum.Columns.DataFalta + ", " + DistribuicaoModulo.Columns.Fk_ModuloCurricular + _
                        ", " + " " + Tables.TempoTipoFaltum + "." + TempoTipoFaltum.Columns.Tempo + " "

        strQuery += "ORDER BY " + LinhaMatriculaFaltum.Columns.DataFalta + " "

        ' The dataset from the first query is replaced. Its ids were already copied into the list,
        ' so nothing is lost.
        DsResultados = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strQuery)

        ' These ids are appended after all of the first query's ids, so the list is ordered by
        ' date within each query, not across both.
        For Each objLinha As DataRow In DsResultados.Tables(0).Rows
            objListaResultado.Add(objLinha("Fk_ModuloCurricular"))
        Next

        ' Returns an empty list when neither query finds a row. No de-duplication is done across
        ' the two result sets.
        Return objListaResultado

    End Function

End Class
End Namespace
