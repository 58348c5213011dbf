Imports BriteRix.DAL
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Profissional
    ''' <summary>
    ''' The situation of a student's enrolment in each subject of a vocational class (one per
    ''' enrolment line): the subject, its option group and the date of the line's situation.
    ''' </summary>
    Public Class ProfissionalSituacaoDaMatricula
        Public Property idDisciplina As Integer
        Public Property idGrupoOpcaoDisciplinar As Integer
        ' The line's situation date (LinhaMatricula.DataSituacao), as TestesLoader's basic-education branch filters by DataSituacao; 1900-01-01 when none.
        Public Property DataMatricula As Date

        ''' <summary>The student's enrolment lines in the class's subject offers (BriteRix).</summary>
        Public Shared Function LoadFrom(idTurma As Integer, idAluno As Integer) As List(Of ProfissionalSituacaoDaMatricula)
            Dim lista As New List(Of ProfissionalSituacaoDaMatricula)
            If idTurma = 0 OrElse idAluno = 0 Then Return lista

            ' The lines joined to their subjects as CriteriosV2's professional students are.
            Dim dt = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, LinhaMatricula.Columns.DataSituacao) _
                .From(LinhaMatricula.Schema) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .ExecuteDataSet().Tables(0)

            For Each r As DataRow In dt.Rows
                lista.Add(New ProfissionalSituacaoDaMatricula With {
                    .idDisciplina = r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0),
                    .idGrupoOpcaoDisciplinar = r.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                    .DataMatricula = r.Try(Of Date)(LinhaMatricula.Columns.DataSituacao, New Date(1900, 1, 1))})
            Next
            Return lista
        End Function
    End Class
End Namespace
