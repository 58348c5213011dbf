' Lookups over enrolments in the Profissional database: enrolment lines, their situations,
' curricular offerings, endorsements, classes and courses. Each public function is independent,
' shares no state with the others and can be called in any order. Hand-written SQL goes through
' MilaLia.Core.SQL.Q, while the class-and-course lookup uses SubSonic's query builder on DB.
' Absent data mostly comes back as an empty dictionary, a pair of empty strings or a placeholder
' string rather than Nothing.
Imports TalroZo.GLOBAL_
Imports BriteRix.DAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports MilaLia.Utilizadores

Namespace Profissional
   Public Class UtilsMatriculaService

      ''' <summary>
      ''' Loads the whole enrolment line by key just to read its situation key.
      ''' </summary>
      Public Function GetFKSituacaoLinhaMatricula(FKLinhaMatricula As Integer) As Integer
         Dim LM As New LinhaMatricula(FKLinhaMatricula)
         Return LM.Fk_SituacaoMatricula
      End Function

      ''' <summary>
      ''' Maps each student to one enrolment-line key among lines whose situation abbreviation
      ''' equals LetraSituacao, within the given curricular offering and class. Students without
      ''' such a line are absent from the result. Student keys are written into the SQL text through
      ''' BuildIN, while the other filters are parameters.
      ''' </summary>
      Public Function GetFKLinhaMatriculaAluno_Situacao(ListaFKAluno As List(Of Integer), FKTurma As Int32, FKOfertaCurricular As Int32, LetraSituacao As String) As Dictionary(Of Int32, Int32)
         Dim SQL = "SELECT " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & ", " & Matricula.Fk_AlunoColumn.QualifiedName & " "
         SQL &= "FROM " & Tables.LinhaMatricula & " INNER JOIN "
         SQL &= Tables.Matricula & " ON " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName & " INNER JOIN "
         SQL &= Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
         SQL &= Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
         SQL &= Tables.SituacaoMatricula & " ON " & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " = " & SituacaoMatricula.Pk_SituacaoMatriculaColumn.QualifiedName & " "
         SQL &= "WHERE (" & SituacaoMatricula.AbreviaturaColumn.QualifiedName & " = @LetraSituacao) AND (" & Matricula.Fk_AlunoColumn.QualifiedName & " IN " & BuildIN(ListaFKAluno) & ") AND "
         SQL &= "(" & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = @FKOfertaCurricular) AND (" & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @FKTurma) "
         ' Grouping on line key and student collapses repeated pairs produced by the joins.
         SQL &= "GROUP BY " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & ", " & Matricula.Fk_AlunoColumn.QualifiedName & " "

         Dim DT As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional, SQL, MilaLia.Core.SQL.Parameter("LetraSituacao", LetraSituacao),
                                                                                                       MilaLia.Core.SQL.Parameter("FKOfertaCurricular", FKOfertaCurricular),
                                                                                                       MilaLia.Core.SQL.Parameter("FKTurma", FKTurma))

         Dim RRV As New Dictionary(Of Int32, Int32)
         For Each LinhaDT As DataRow In DT.Rows
            Dim FKAluno As Int32 = LinhaDT.Try(Of Integer)("FK_Aluno", 0)
            Dim FKLM As Int32 = LinhaDT.Try(Of Integer)("PK_LinhaMatricula", 0)
            ' If a student has several matching lines, the first row wins and later ones are
            ' dropped. The query has no ORDER BY, so which row comes first is not fixed.
            If Not RRV.ContainsKey(FKAluno) Then RRV.Add(FKAluno, FKLM)
         Next

         Return RRV
      End Function

      ''' <summary>
      ''' Each key from LFKMatriculas that has lines in situation 2, 3 or 6 maps to its (curricular
      ''' offering, situation date) pairs, and enrolments with no such line are left out. Example:
      ''' enrolment 7 with lines in offerings 40 and 41 gives RRV(7) = [(40, d1), (41, d2)].
      ''' </summary>
      Public Function GetMatriculasAM_TR_MT(LFKMatriculas As List(Of Integer)) As Dictionary(Of Int32, List(Of Tuple(Of Int32, Date)))
         'VAMOS BUSCAR TODAS AS MATRICULAS DESTE CURSO E ALUNO E FICAMOS SÓ COM AS QUE BÃO MATRICULAS ANTIGAS E AS DA TURMA DESEJADA 
         Dim RRV As New Dictionary(Of Int32, List(Of Tuple(Of Int32, Date)))
         If LFKMatriculas.Count = 0 Then Return RRV

         Dim SQLMatriculas_Alunos = "SELECT " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & ", " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & ", " & LinhaMatricula.DataSituacaoColumn.QualifiedName & " "
         SQLMatriculas_Alunos &= "FROM " & Tables.LinhaMatricula & " INNER JOIN "
         SQLMatriculas_Alunos &= Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " "
         SQLMatriculas_Alunos &= "WHERE (" & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " IN (2, 3, 6)) AND (" & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " <> 1) AND (" & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " IN " & BuildIN(LFKMatriculas) & ") "

         Dim DTMatriculas_Alunos As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional, SQLMatriculas_Alunos, MilaLia.Core.SQL.EmptyParam)

         If DTMatriculas_Alunos.Rows.Count = 0 Then Return RRV

         Dim ListaFKMatriculas = CType(DTMatriculas_Alunos.Distinct("FK_Matricula"), IEnumerable(Of Integer)).ToList()
         For Each FKMatricula In ListaFKMatriculas
            Dim LMatriculas As New List(Of Tuple(Of Int32, Date))
            ' The table is filtered once per distinct enrolment with a DataTable filter expression
            ' built from the integer key.
            For Each LinhaDT As DataRow In DTMatriculas_Alunos.Select("FK_Matricula = " & FKMatricula & "")
               ' A missing offering becomes 0 and a missing situation date becomes 1 January 1900,
               ' and the time part of the date is dropped.
               LMatriculas.Add(Tuple.Create(Of Int32, Date)(LinhaDT.Try(Of Integer)("FK_OfertaCurricular", 0), LinhaDT.Try(Of Date)("DataSituacao", New Date(1900, 1, 1)).Date))
            Next
            If Not RRV.ContainsKey(FKMatricula) Then RRV.Add(FKMatricula, LMatriculas)
         Next

         Return RRV
      End Function

      ''' <summary>
      ''' Returns (Abreviatura, AverbamentoX) of the enrolment's endorsement. It returns two empty
      ''' strings if the enrolment does not exist, if it has no endorsement key or key 0, or if that
      ''' endorsement does not exist.
      ''' </summary>
      Public Function Get_Sigla_TextoAverbamentoAluno(FKMatricula As Int32) As Tuple(Of String, String)
         Dim Matricula As New Matricula(FKMatricula)
         If Matricula.IsNew Then Return Tuple.Create("", "")

         If Matricula.Fk_AverbamentoHasValue AndAlso Matricula.Fk_Averbamento <> 0 Then
            Dim Averbamento As New Averbamento(Matricula.Fk_Averbamento)
            If Averbamento.IsNew Then Return Tuple.Create("", "")
            Return Tuple.Create(Averbamento.Abreviatura, Averbamento.AverbamentoX)
         Else
            Return Tuple.Create("", "")
         End If

      End Function

      ''' <summary>
      ''' Returns "IDTurma#IDCurso#Curso#Portaria" strings for the student's classes in AnoLectivo,
      ''' or in any year if that year has none. Rows come newest enrolment first and only the first
      ''' row per NumOfT is kept. Example: rows (turma 12, NumOfT 3, newer) and (turma 10, NumOfT 3,
      ''' older) yield only the turma 12 entry.
      ''' </summary>
      Public Function DaListaIDTurmaCursoAluno(PKAluno As Integer, AnoLectivo As Integer) As List(Of String)

         ' Every selected column, DataMatricula included, is grouped on, so a class can come back
         ' once per distinct enrolment date.
         Dim LEstruturasFromPastas As DataSet = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                                          New Aggregate(Curso.Pk_CursoColumn, "IDCurso", AggregateFunction.GroupBy),
                                                          New Aggregate(Curso.NomeColumn, "Curso", AggregateFunction.GroupBy),
                                                          New Aggregate(Curso.PortariaColumn, "Portaria", AggregateFunction.GroupBy),
                                                          New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy),
                                                          New Aggregate(Turma.NumeroOfertaCursoColumn, "NumOfT", AggregateFunction.GroupBy)).From(Turma.Schema).
                                                          InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                                          InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                                          InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                                          InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                                                          InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                                          InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                                          InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                                                          Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).
                                                          And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                                                          OrderDesc(Matricula.Columns.DataMatricula).
                                                          ExecuteDataSet

         ' Same query as above without the AnoLectivo filter.
         If LEstruturasFromPastas.Tables(0).Rows.Count = 0 Then
            LEstruturasFromPastas = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                                   New Aggregate(Curso.Pk_CursoColumn, "IDCurso", AggregateFunction.GroupBy),
                                                   New Aggregate(Curso.NomeColumn, "Curso", AggregateFunction.GroupBy),
                                                           New Aggregate(Curso.PortariaColumn, "Portaria", AggregateFunction.GroupBy),
                                                   New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy),
                                                   New Aggregate(Turma.NumeroOfertaCursoColumn, "NumOfT", AggregateFunction.GroupBy)).From(Turma.Schema).
                                                           InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                                           InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                                           InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                                           InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                                                           InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                                           InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                                           InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                                                           Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).
                                  OrderDesc(Matricula.Columns.DataMatricula).
                                                           ExecuteDataSet

         End If

         Dim LRV As New List(Of String)

         ' Holds the NumOfT values already used, and a row whose NumOfT is already here is
         ' skipped.
         Dim ListaIDTurmas As New List(Of Integer)
         For Each LinhaDT As DataRow In LEstruturasFromPastas.Tables(0).Rows
            Dim NumOfT = LinhaDT.Try(Of Integer)("NumOfT", 0)
            If ListaIDTurmas.Contains(NumOfT) Then Continue For
            ListaIDTurmas.Add(NumOfT)
            ' Missing IDs become "0" and a missing Curso or Portaria becomes empty, and all three
            ' "#" separators are still written.
            Dim vv As String = "" & LinhaDT.Try(Of String)("IDTurma", "0") & "#" & LinhaDT.Try(Of String)("IDCurso", "0") & "#" & LinhaDT.Try(Of String)("Curso", "") & "#" & LinhaDT.Try(Of String)("Portaria", "")
            If Not LRV.Contains(vv) Then LRV.Add(vv)
         Next

         ' Keeps the result from ever being empty, using zero IDs and empty texts in the same
         ' layout.
         If LRV.Count = 0 Then LRV.Add("0#0##")

         Return LRV
      End Function

   End Class
End Namespace
