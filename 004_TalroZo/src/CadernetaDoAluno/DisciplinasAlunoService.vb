' Resolves a student's enrolment, creche offer, curricular matrix and subject keys by querying the
' database step by step. Most lookups start from GetIDMatriculaByAnoLectivoIdAluno, which finds
' the enrolment through the class the student belongs to in a given school year. They then read
' the creche offer row tied to that enrolment. Each method returns a single scalar.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace CadernetaDoAluno
    Public Class DisciplinasAlunoService


        ''' <summary>
        ''' Follows the chain from enrolment to the creche offer's curricular matrix, and then from
        ''' the matrix to its subject.
        ''' </summary>
        Public Function GetIDDisciplinaAlunoCreche(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Integer
            Dim idMatricula As Integer = GetIDMatriculaByAnoLectivoIdAluno(idAluno, anoLectivo)
            Dim idMatrizCurricula As Integer = DALENSINOBASICO.DB.Select(OfertaAlunoCreche.Columns.Fk_MatrizCurricular) _
                                               .From(OfertaAlunoCreche.Schema) _
                                               .Where(OfertaAlunoCreche.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                                               .ExecuteScalar(Of Integer)

            Return GetIDDisciplinaByMatrizCurricular(idMatrizCurricula)
        End Function


        ''' <summary>
        ''' Performs the same enrolment lookup as GetIDDisciplinaAlunoCreche, but returns the key of
        ''' the creche offer row instead of a subject.
        ''' </summary>
        Public Function GetIDOfertaAlunoCreche(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Integer
            Dim idMatricula As Integer = GetIDMatriculaByAnoLectivoIdAluno(idAluno, anoLectivo)
            Dim idOfertaaluno As Integer = DALENSINOBASICO.DB.Select(OfertaAlunoCreche.Columns.Pk_OfertaAlunoCreche) _
                                               .From(OfertaAlunoCreche.Schema) _
                                               .Where(OfertaAlunoCreche.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                                               .ExecuteScalar(Of Integer)

            Return idOfertaaluno
        End Function

        Public Function GetIDMatriculaByAnoLectivoIdAluno(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Integer
            ' The join to Turma is needed because the school year is stored on the class, not on
            ' the enrolment. ExecuteScalar reads only the first row, so a student with two
            ' enrolments in the same year yields one of them.
            Dim idMatricula As Integer = DALENSINOBASICO.DB.Select(Matricula.Columns.Pk_Matricula) _
                                                .From(Matricula.Schema) _
                                                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                                .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                                .ExecuteScalar(Of Integer)
            Return idMatricula
        End Function

        Public Function GetIDDisciplinaByMatrizCurricular(ByVal idMatrizCurricular As Integer) As Integer
            ' Reads the subject stored on the given curricular matrix row.
            Dim idDisciplina As Integer = DALENSINOBASICO.DB.Select(MatrizCurricular.Columns.Fk_Disciplina) _
                                      .From(MatrizCurricular.Schema) _
                                      .Where(MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(idMatrizCurricular) _
                                      .ExecuteScalar(Of Integer)
            Return idDisciplina
        End Function

        Public Function GetIDMatizCurricularByIDDisciplinaAluno(ByVal idMAtricula As Integer, ByVal idDisciplina As Integer) As Integer
            ' Goes from the enrolment's lines to the shift offer, then to the curricular offer,
            ' then to the matrix, keeping only matrices for the given subject. Grouping by the
            ' matrix key reduces several enrolment lines on the same matrix to one row.
            Return DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "IDMatriz", SubSonic.AggregateFunction.GroupBy)) _
                    .From(LinhaMatricula.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMAtricula) _
                    .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                    .ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)
        End Function

        Public Function HasOfertaCreche(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Boolean
            Dim idMatricula As Integer = GetIDMatriculaByAnoLectivoIdAluno(idAluno, anoLectivo)
            ' Selects the creche offer rows of the student's enrolment for that year and converts
            ' the scalar result to a Boolean.
            Dim hasOferta As Boolean = DALENSINOBASICO.DB.Select() _
                                               .From(OfertaAlunoCreche.Schema) _
                                               .Where(OfertaAlunoCreche.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                                               .ExecuteScalar(Of Boolean)

            Return hasOferta
        End Function

    End Class
End Namespace
