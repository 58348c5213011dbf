Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' The teachers with an active assignment (OfertaProfessor) to the discipline in the class, each once.
        ''' </summary>
        Public Function DaListaProfessoresNaDisciplinaETurma(pkDisciplina As Integer, pkTurma As Integer) As List(Of Integer)
            ' The joins run from the curricular offer, filtered by class, through the curriculum
            ' matrix, filtered by discipline, and the shift offer to the teacher assignment, which
            ' must be active. A teacher assigned on several shifts of the same offer therefore
            ' returns several rows here, one for each assignment.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).From(DALENSINOBASICO.OfertaCurricular.Schema) _
                     .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                     .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                     .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                     .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                     .And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsEqualTo(True).ExecuteDataSet().Tables(0)
            ' Collapsing on the professor key leaves each teacher once, however many shift
            ' assignments matched.
            Return DataTables.Distinct(dt, DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor)
        End Function

    End Class
End Namespace
