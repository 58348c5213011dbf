' Finds other enrollments that the given enrollments' students have in one school year with
' situation code 7, and counts their absences of type 1 or 3. The constructor runs this lookup
' once and keeps the enrollment ids it finds. Every query method then reads absences only for
' those ids. GetFaltasInjustificadas returns a plain count per student, and
' GetFaltasInjustificadasAlunos returns totals split by discipline, group and type, wrapped in
' FaltasMTAluno for lookup. Both return empty results when no such enrollments were found.
Imports InovarDal
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Public Class FaltasMTInicialController
    Const MT As Integer = 7
    ''' <summary>
    ''' Starts empty, so when the constructor skips its queries both methods return empty results
    ''' without touching the database.
    ''' </summary>
    Private myIdsMatriculas As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' The first query collects the distinct student ids of the given enrollments. The second keeps
    ''' only those students' enrollments with situation MT in classes of anoLetivo. Nothing or an
    ''' empty list leaves myIdsMatriculas empty.
    ''' </summary>
    Sub New(IdsMatricula As List(Of Integer), anoLetivo As Integer)
        If ((Not IdsMatricula Is Nothing AndAlso IdsMatricula.Any)) Then
            Dim IdsAlunos As List(Of Integer) = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno) _
            .From(DALENSINOBASICO.Matricula.Schema) _
            .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
            .In(IdsMatricula) _
            .ExecuteDataSet.Tables(0).ColumnAsList(Of Integer)()
            If (IdsAlunos.Any) Then
                ' The Turma join is needed for the AnoLectivo filter, and NotIn drops the input
                ' enrollments. For input [10] for student 5, who also has enrollment 11 with
                ' situation 7 in the same year, the stored list is [11].
                Me.myIdsMatriculas = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
                .From(DALENSINOBASICO.Turma.Schema) _
                .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(MT) _
                .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(IdsAlunos) _
                .And(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).NotIn(IdsMatricula) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .ExecuteDataSet.Tables(0).Distinct()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns a map from student id to the number of type 1 or 3 absence rows across that
    ''' student's stored enrollments.
    ''' </summary>
    Function GetFaltasInjustificadas() As Dictionary(Of Integer, Integer)
        Dim Resultado As New Dictionary(Of Integer, Integer)
        If ((Not Me.myIdsMatriculas Is Nothing AndAlso Me.myIdsMatriculas.Any)) Then
            Dim TempResult As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta) _
            .From(DALENSINOBASICO.Turma.Schema) _
            .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
            .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).In(Me.myIdsMatriculas) _
            .And(DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta).[In](1, 3).ExecuteDataSet.Tables(0)
            ' Loops over the stored ids and filters the single query result in memory. An
            ' enrollment with no absence rows is skipped and adds no key.
            For Each idMatricula As Integer In Me.myIdsMatriculas
                Dim rowsMatricula As DataRow() = TempResult.[Select](DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & idMatricula)
                If rowsMatricula.Length = 0 Then
                    Continue For
                End If
                ' All rows of one enrollment share its student, so the first row is enough.
                Dim idAluno As Integer = rowsMatricula.First.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
                ' Counts add up across enrollments: student 5 with 3 rows on enrollment 11 and 2
                ' rows on enrollment 12 gives Resultado(5) = 5.
                Resultado(idAluno) = If(Resultado.ContainsKey(idAluno), Resultado(idAluno), 0) + rowsMatricula.Count
            Next
        End If
        Return Resultado
    End Function
    Function GetFaltasInjustificadasAlunos() As FaltasMTAluno
        Dim Faltas As New List(Of FaltasMTInicialController.FaltasMTDisciplina)
        If (Me.myIdsMatriculas Is Nothing OrElse Not Me.myIdsMatriculas.Any) Then Return New FaltasMTAluno()
        ' Grouping and counting happen in SQL. The aliases Total, IdAluno, IdDisciplina, IdGrupo
        ' and IdTipo match the FaltasMTDisciplina property names, which ExecuteTypedList uses to
        ' fill each object. The left join keeps absences whose curricular matrix has no type
        ' correspondence.
        Faltas = DALENSINOBASICO.DB.Select(
            DALENSINOBASICO.MatriculaFaltum.Pk_MatriculaFaltaColumn.Count("Total"),
            DALENSINOBASICO.Matricula.Fk_AlunoColumn.Group("IdAluno"),
            DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.Group("IdDisciplina"),
            DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("IdGrupo"),
            DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.Group("IdTipo")
        ) _
            .From(DALENSINOBASICO.Turma.Schema) _
            .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
            .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).In(Me.myIdsMatriculas) _
            .And(DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta).In(1, 3) _
            .ExecuteTypedList(Of FaltasMTInicialController.FaltasMTDisciplina)()
        Return New FaltasMTAluno(Faltas)
    End Function
    ''' <summary>
    ''' Indexes the grouped totals by student, then by a discipline/group/type key, so lookups need
    ''' no further queries.
    ''' </summary>
    Class FaltasMTAluno
        Dim _faltas As Dictionary(Of Integer, Dictionary(Of String, FaltasMTDisciplina)) = New Dictionary(Of Integer, Dictionary(Of String, FaltasMTDisciplina))()
        Sub New()

        End Sub
        Sub New(faltas As List(Of FaltasMTInicialController.FaltasMTDisciplina))
            ' When two rows share a student and key, only the first row is kept and the other
            ' rows' totals are not counted.
            Me._faltas = faltas _
            .GroupBy(Function(x) x.IdAluno) _
            .ToDictionary(Function(x) x.Key, Function(z) z.GroupBy(Function(d) GetKey(d)) _
                  .ToDictionary(Function(c) c.Key, Function(a) a.First()))
        End Sub
        ''' <summary>
        ''' Adds up every grouped total of the student. An unknown student gets an empty dictionary
        ''' from GetDoAluno and therefore 0.
        ''' </summary>
        Function GetTotalFaltas(idAluno As Integer) As Integer
            Dim dic As Dictionary(Of String, FaltasMTDisciplina) = Me.GetDoAluno(idAluno)
            If (dic.Values Is Nothing) Then Return 0
            Return dic.Values.Sum(Function(x) x.Total)
        End Function
        Function GetTotalFaltas(idAluno As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As Integer
            Dim dic As Dictionary(Of String, FaltasMTDisciplina) = Me.GetDoAluno(idAluno)
            If (dic.Values Is Nothing) Then Return 0
            ' Builds the key the same way as the constructor, so a combination with no absences
            ' returns 0.
            Dim dis As FaltasMTDisciplina = dic.Try(GetKey(idDisciplina, idGrupo, idTipo), Nothing)
            If (dis Is Nothing) Then Return 0
            Return dis.Total
        End Function
        Private Function GetDoAluno(idAluno As Integer) As Dictionary(Of String, FaltasMTDisciplina)
            Return Me._faltas.Try(idAluno, New Dictionary(Of String, FaltasMTDisciplina))
        End Function
        Private Function GetKey(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As String
            ' For example, discipline 12, group 3 and type 4 give the key "12_3_4".
            Return String.Join("_", idDisciplina, idGrupo, idTipo)
        End Function
        Private Function GetKey(d As FaltasMTDisciplina) As String
            Return Me.GetKey(d.IdDisciplina, d.IdGrupo, d.IdTipo)
        End Function
    End Class
    ''' <summary>
    ''' Holds one grouped row from GetFaltasInjustificadasAlunos: the absence count for one student
    ''' in one discipline, group and type combination.
    ''' </summary>
    Public Class FaltasMTDisciplina
        Public Property IdAluno As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer
        Public Property Total As Integer
    End Class
End Class
