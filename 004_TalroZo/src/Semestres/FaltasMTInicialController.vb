' Finds, for a set of enrollments, the other enrollments of the same students in a given school
' year whose situation equals MT, then counts absence records of types 1 and 3 on those
' enrollments per student. The constructor does all the selection and stores the resulting
' enrollment ids in a field. GetFaltasInjustificadas reads only that field, so it must be called
' on a constructed instance. Any empty step leaves the field empty, and the method then returns an
' empty dictionary.
Imports InovarDal
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace Semestres
Public Class FaltasMTInicialController

#Region "Privates"

    ''' <summary>
    ''' Compared with the enrollment situation column, so only enrollments in this situation are
    ''' kept.
    ''' </summary>
    Private Const MT As Integer = 7
#End Region

#Region "Fields"

    ''' <summary>
    ''' Starts as an empty list, so an early exit in the constructor leaves it empty rather than
    ''' Nothing.
    ''' </summary>
    Dim myIdsMatriculas As New List(Of Integer)

#End Region

#Region "Ctor"

    Public Sub New(ByVal IdsMatricula As List(Of Integer), anoLetivo As Integer)
        ' Returns before any query runs, so no ids are collected.
        If (IdsMatricula Is Nothing OrElse IdsMatricula.Any = False) Then
            Exit Sub
        End If

        Dim myIdsAlunos As List(Of Integer) = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno) _
                                                    .From(DALENSINOBASICO.Matricula.Schema) _
                                                    .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(IdsMatricula) _
                                                    .ExecuteDataSet.Tables(0).ColumnAsList(Of Integer)

        If (myIdsAlunos.Any = False) Then
            Exit Sub
        End If

        ' Joins Turma to filter on its school year, and excludes the given enrollments so only the
        ' students' other enrollments remain.
        myIdsMatriculas = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
                                                    .From(DALENSINOBASICO.Turma.Schema) _
                                                    .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                                    .Where(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(MT) _
                                                    .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(myIdsAlunos) _
                                                    .And(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).NotIn(IdsMatricula) _
                                                    .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                                    .ExecuteDataSet.Tables(0) _
                                                    .Distinct

    End Sub

#End Region

    Public Function GetFaltasInjustificadas() As Dictionary(Of Integer, Integer)

        Dim NrFaltasInjustificadas As New Dictionary(Of Integer, Integer)

        If (myIdsMatriculas Is Nothing OrElse myIdsMatriculas.Any = False) Then
            Return NrFaltasInjustificadas
        End If

        ' Returns one row per absence record, carrying its student and enrollment so rows can be
        ' grouped by enrollment below.
        Dim DtFaltas As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                              DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
                                                              DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta) _
                                                      .From(DALENSINOBASICO.Turma.Schema) _
                                                      .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                                      .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                      .InnerJoin(DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                                      .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).In(myIdsMatriculas) _
                                                      .And(DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta).In(1, 3) _
                                                      .ExecuteDataSet() _
                                                      .Tables(0)

        For Each Matricula In myIdsMatriculas
            ' Filters the already loaded table in memory by enrollment id rather than querying
            ' again.
            Dim Lista() As DataRow = DtFaltas.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & Matricula)
            If Lista.Length = 0 Then Continue For

            ' Falls back to 0 as the student key if the column can't be read as an integer.
            Dim myAluno As Integer = Lista.First.Try(Of Integer)(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)

            ' Assignment overwrites, so a student with two counted enrollments keeps the count
            ' from the later one in the list; for example, enrollment 10 with 3 rows for student 5
            ' gives {5: 3}.
            NrFaltasInjustificadas(myAluno) = Lista.Count
        Next

        Return NrFaltasInjustificadas

    End Function

End Class
End Namespace
