Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Partial Public Class MatriculaService

        ''' <summary>
        ''' The subjects added to the curricula of the class's enrolments (AdicaoCurriculoAluno): one entry
        ''' per enrolment and subject.
        ''' </summary>
        Public Function GetAdicaoCurricular(pkTurma As Integer) As List(Of DTOMatriculaDisciplina)
            Dim dt As DataTable = DB.Select(AdicaoCurriculoAluno.Columns.Fk_Matricula & " Fk_Matricula", AdicaoCurriculoAluno.Columns.Fk_Disciplina & " Fk_Disciplina").
                From(AdicaoCurriculoAluno.Schema).
                InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn).
                Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).
                ExecuteDataSet().Tables(0)
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) Tuple.Create(r.Try("Fk_Disciplina", 0), r.Try("Fk_Matricula", 0))).Distinct().
                Select(Function(x) New DTOMatriculaDisciplina(x.Item1, x.Item2)).ToList()
        End Function

    End Class

End Namespace
