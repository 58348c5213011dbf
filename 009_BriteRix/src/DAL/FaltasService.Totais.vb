' Counts and lists a student's or a class's absences by querying the database through SubSonic.
' Some queries use the fluent DB.Select builder and run with ExecuteDataSet. Others take the
' builder's SELECT/FROM/JOIN text, append hand-written joins and filters, and run it with
' ServicoUtil.GetDataSet on the SubSonicProvider default connection. The methods keep no shared
' state and each one opens its own query, so they can be called in any order. The course-wide
' total is the only one that depends on another service: TurmaService.DaLista3TurmasCurso supplies
' the class ids it filters on.
Imports SubSonic
Imports System.Collections.Generic
Imports MilaLia.Core
Imports System.Linq

Namespace DAL

  Partial Public Class FaltasService


    ''' <summary>
    ''' Runs two queries of the same shape and returns their rows merged into one table with columns
    ''' module, enrolment, absence date and lesson slot. The first query matches absences to teacher
    ''' summaries given on the enrolment's own shift offer. The second matches summaries whose shift
    ''' offer is 0. Rows are ordered by date within each query; the second query's rows are merged
    ''' into the first table before it is returned.
    ''' </summary>
    Public Function DaListaModulosFaltasAlunoDisciplina(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, _
                                                    ByVal DataInicio As Date, ByVal DataFim As Date, ByVal LTipoFaltas As List(Of Integer), _
                                                    ByVal IDComponenteFormacao As Integer) As DataTable

      Dim Ds As New DataSet
      Dim Lista As New List(Of Integer)
      Dim Sql As String = ""
      ' The IN list always opens with 0 so it is never empty. An empty LTipoFaltas gives "(0)",
      ' and {2, 5} gives "(0, 2, 5)". The list is reused unchanged by both queries.
      Dim StTipoFalta As String = "(0"
      Dim Tabela As New DataTable

      For i As Integer = 0 To LTipoFaltas.Count - 1
        StTipoFalta += ", " & LTipoFaltas(i)
      Next
      StTipoFalta &= ")"

      ' BuildSqlStatement returns only text, so the joins the builder cannot express are appended
      ' as raw SQL below. The builder chain walks from absence to enrolment line, shift offer,
      ' curricular offer, curricular distribution and finally the matrix, which carries the
      ' discipline and training component.
      Sql = DB.Select(DistribuicaoModulo.Columns.Fk_ModuloCurricular, LinhaMatricula.Columns.Fk_Matricula, _
                      LinhaMatriculaFaltum.Columns.DataFalta, TempoTipoFaltum.TempoColumn.QualifiedName) _
            .From(LinhaMatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .BuildSqlStatement

      ' Links each enrolment line to the module distributions it is enrolled in, which is the key
      ' used to find that module's summaries.
      Sql += "INNER JOIN " & Tables.LinhaMatriculaModulo & " " & _
             "ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & _
             Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_LinhaMatricula & " "

      ' A summary only qualifies when it is for the same module distribution, the same shift offer
      ' and the same day as the absence. Absences on days with no summary for that module drop
      ' out.
      Sql += "INNER JOIN " & Tables.ProfessorSumario & " " & _
             "ON " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_DistribuicaoModulo & " AND " & _
             Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_OfertaTurno & " AND " & _
             Tables.LinhaMatriculaFaltum & "." & LinhaMatriculaFaltum.Columns.DataFalta & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.DataSumario & " "

      ' There is no new JOIN keyword here, so this text extends the previous ON clause: the
      ' summary must also be for the matrix's discipline and the offer's class.
      Sql += "AND " & _
             Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Disciplina & " AND " & _
             Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " "

      ' DistribuicaoModulo provides Fk_ModuloCurricular for the output. It must agree with both
      ' the enrolment's module and the curricular offer, so a module distributed for another offer
      ' is excluded.
      Sql += "INNER JOIN " & Tables.DistribuicaoModulo & " " & _
             "ON " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " = " & _
             Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Pk_DistribuicaoModulo & " AND " & _
             Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & _
             Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " "

      ' Ties the absence's slot number to the summary's lesson slot. An absence is therefore
      ' credited only to the module whose summary was given in that same slot on that day.
      Sql += "INNER JOIN " & Tables.AnoLectivoTempoLectivo & " " & _
             "ON " & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Tempo & " = " & _
             Tables.AnoLectivoTempoLectivo & "." & AnoLectivoTempoLectivo.Columns.Tempo & " AND " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_TempoLectivo & " = " & _
             Tables.AnoLectivoTempoLectivo & "." & AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo & " "

      ' Dates are written as dd-MM-yyyy and parsed with CONVERT style 105 (dd-mm-yyyy), so the
      ' server reads them the same way whatever its language setting. BETWEEN includes both ends,
      ' and only the date part is passed.
      Sql += "WHERE " & _
             "(" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
             Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & _
             LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND " & _
             "CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) AND (" & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "


      Sql += "AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & StTipoFalta & ") "


      ' Grouping on every selected column collapses duplicates produced by the joins, such as
      ' several matching summaries for the same slot, so each module, enrolment, date and slot
      ' appears once.
      Sql += "GROUP BY " & _
             LinhaMatriculaFaltum.Columns.DataFalta & ", " & _
             DistribuicaoModulo.Columns.Fk_ModuloCurricular & ", " & _
              Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Tempo & ", " & LinhaMatricula.Columns.Fk_Matricula & ", " & _
             TempoTipoFaltum.TempoColumn.QualifiedName & " "

      Sql += "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " "

      ' Only the first table of the returned DataSet holds the result; it becomes the base that
      ' the second query is merged into.
      Ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)
      Tabela = Ds.Tables(0)

      ' Same select and base joins as above; only the summary join and the WHERE clause differ.
      Sql = DB.Select(DistribuicaoModulo.Columns.Fk_ModuloCurricular, LinhaMatricula.Columns.Fk_Matricula, _
                      LinhaMatriculaFaltum.Columns.DataFalta, TempoTipoFaltum.TempoColumn.QualifiedName) _
            .From(LinhaMatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .BuildSqlStatement

      Sql += "INNER JOIN " & Tables.LinhaMatriculaModulo & " " & _
             "ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & _
             Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_LinhaMatricula & " "

      ' Unlike the first query, the summary is not required to match the enrolment's shift offer
      ' here; the WHERE clause instead demands a shift offer of 0.
      Sql += "INNER JOIN " & Tables.ProfessorSumario & " " & _
             "ON " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_DistribuicaoModulo & " AND " & _
             Tables.LinhaMatriculaFaltum & "." & LinhaMatriculaFaltum.Columns.DataFalta & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.DataSumario & " "

      Sql += "AND " & _
             Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Disciplina & " AND " & _
             Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " = " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " "

      Sql += "INNER JOIN " & Tables.DistribuicaoModulo & " " & _
             "ON " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " = " & _
             Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Pk_DistribuicaoModulo & " AND " & _
             Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & _
             Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " "


      Sql += "INNER JOIN " & Tables.AnoLectivoTempoLectivo & " " & _
             "ON " & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Tempo & " = " & _
             Tables.AnoLectivoTempoLectivo & "." & AnoLectivoTempoLectivo.Columns.Tempo & " AND " & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_TempoLectivo & " = " & _
             Tables.AnoLectivoTempoLectivo & "." & AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo & " "

      ' Fk_OfertaTurno = 0 selects the summaries not tied to any shift offer, the ones the first
      ' query could not match because it compared against a real shift offer id.
      Sql += "WHERE " & _
             "(" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
             Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_OfertaTurno & " = 0) AND (" & _
             LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND " & _
             "CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) AND (" & _
             Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "

      Sql += "AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & StTipoFalta & ") "


      Sql += "GROUP BY " & _
             LinhaMatriculaFaltum.Columns.DataFalta & ", " & _
             DistribuicaoModulo.Columns.Fk_ModuloCurricular & ", " & _
              " " & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Tempo & ", " & LinhaMatricula.Columns.Fk_Matricula & ", " & _
             TempoTipoFaltum.TempoColumn.QualifiedName & " "

      Sql += "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " "

      Ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)
      ' The first query's table is what is returned, now also holding the second query's rows.
      Tabela.Merge(Ds.Tables(0))
      Return Tabela
    End Function

    ''' <summary>
    ''' Returns how many absence rows of the given type exist for the class. There is no grouping or
    ''' DISTINCT, so an absence with several slot rows of that type counts once per slot row. The
    ''' count is taken from the rows fetched, not computed by the database.
    ''' </summary>
    Public Function DaTotalFaltasTurmaPeloIDTipoFalta(ByVal IDTurma As Integer, ByVal IDTipoFalta As Integer) As Integer
      Dim Ds As DataSet = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta) _
          .From(LinhaMatriculaFaltum.Schema) _
          .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
          .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
          .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
          .And(TempoTipoFaltum.Columns.Fk_TipoFalta).IsEqualTo(IDTipoFalta) _
          .ExecuteDataSet

      Return Ds.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' Same count as DaTotalFaltasTurmaPeloIDTipoFalta, narrowed to one discipline through the
    ''' curricular distribution and matrix joins.
    ''' </summary>
    Public Function DaTotalFaltasDisciplinaTurmaPeloIDTipoFalta(ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal IDTipoFalta As Integer) As Integer
      ' The class is reached through the enrolment line's shift offer and then its curricular
      ' offer.
      Dim Ds As DataSet = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta) _
          .From(LinhaMatriculaFaltum.Schema) _
          .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
          .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
          .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
          .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
          .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
          .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
          .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
          .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
          .And(TempoTipoFaltum.Columns.Fk_TipoFalta).IsEqualTo(IDTipoFalta) _
          .ExecuteDataSet

      ' Counted on the client, like the class-wide total, one per matching slot row.
      Return Ds.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' Função que identifica a data do dia em que o aluno atinge faltas injustificadas.
    ''' Para conseguir identificar, utiliza-se o parâmetro MaximoFaltas. Nesta variável
    ''' é colocada a quantidade de minutos que gera as faltas. Ex: se o limite de faltas
    ''' injustificadas é 45 minutos, e as faltas forem de tempos lectivos, então o parâmetro
    ''' será 09, pois um tempo lectivo sai igual a 05 minutos.
    ''' </summary>
    ''' <param name="IDMatricula"></param>
    ''' <param name="DataInicio"></param>
    ''' <param name="DataFim"></param>
    ''' <param name="MaximoFaltas"></param>
    ''' <param name="ValorFormulaParaMinutosTempoLectivo">Esta variável é dividida pelo maximo de faltas injustificadas. 
    ''' Caso a tempo lectivo tenha valor de 05 minutos, você precisa digitar Valor Injusticado / 5</param>
    ''' <returns>String: dd/MM/yyyy</returns>
    Public Function DaDiaAtingiuLimiteFaltas(ByVal IDMatricula As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, _
                                             ByVal MaximoFaltas As Integer, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As String

      Dim Ds As New DataSet
      Dim Lista As New List(Of Date)
      Dim Sql As String = ""

      ' Selecting and grouping by the slot record's primary key makes each result row one slot of
      ' absence. A day with three absent slots therefore yields three rows.
      Sql = DB.Select(LinhaMatriculaFaltum.Columns.DataFalta, _
                      TempoTipoFaltum.Columns.Pk_TempoTipoFalta) _
            .From(LinhaMatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
            .BuildSqlStatement

      ' Only absence type ids 1, 3 and 4 are counted toward the limit, and only within the given
      ' date range for this enrolment.
      Sql &= "WHERE " & _
             "(" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & _
             TempoTipoFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4)) AND (" & _
             LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND " & _
             "CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "

      Sql &= "GROUP BY " & _
             LinhaMatriculaFaltum.Columns.DataFalta & ", " & _
             TempoTipoFaltum.Columns.Pk_TempoTipoFalta & " "

      ' Ordering by date lets the loop below stop at the first day the running count reaches the
      ' limit. Rows within the same day share the date, so their relative order does not change
      ' the result.
      Sql &= "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " "

      Ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

      Dim TotalFaltas As Integer = 0
      ' The threshold is rounded up. MaximoFaltas 45 with 5 gives 9 rows, while 46 with 5 gives
      ' 9.2, rounded to 10. A divisor of 0 yields Infinity, which CInt rejects with an
      ' OverflowException. A threshold of 1 or less returns the first row's date.
      Dim MaxFaltas As Integer = CInt(Math.Ceiling(MaximoFaltas / ValorFormulaParaMinutosTempoLectivo))
      ' Each row adds one slot to the running total. The date returned belongs to the row where
      ' the total first reaches the threshold, so with a threshold of 9 it is the date of the
      ' ninth slot.
      For Each Linha As DataRow In Ds.Tables.Item(0).Rows

        TotalFaltas += 1
        If TotalFaltas >= MaxFaltas Then
          Return CStr(Linha("DataFalta"))
        End If
      Next

      ' An empty string means the limit was not reached within the range, including when there
      ' were no rows at all.
      Return ""
    End Function

    ''' <summary>
    ''' Counts one student's absences of a given type across the classes of the course, taking the
    ''' class list from TurmaService rather than the single class passed in.
    ''' </summary>
    Public Function DaTotalFaltasCursoPeloAlunoIDTipoFalta(ByVal IDEscola As Integer, ByVal IDTurma As Integer,
                                                       ByVal IDTipoFalta As Integer, ByVal IDAluno As Integer) As Integer
      Dim T As New TurmaService
      ' The returned ids feed the IN filter below, so only classes in this list contribute to the
      ' count.
      Dim TurmasDestaCurso As List(Of Integer) = T.DaLista3TurmasCurso(IDTurma, IDEscola)

      ' Matricula is joined only to filter by student; the class filter again goes through the
      ' shift offer to the curricular offer.
      Dim Ds As DataSet = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta) _
                          .From(LinhaMatriculaFaltum.Schema) _
                          .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                          .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                          .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                          .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                          .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                          .Where(OfertaCurricular.Columns.Fk_Turma).In(TurmasDestaCurso) _
                          .And(TempoTipoFaltum.Columns.Fk_TipoFalta).IsEqualTo(IDTipoFalta) _
                          .And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                          .ExecuteDataSet
      ' As with the other totals, each matching slot row counts once, so one absence spanning
      ' several slots of this type adds several.
      Return Ds.Tables(0).Rows.Count
    End Function

  End Class
End Namespace
