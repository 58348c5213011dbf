Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>Subject id of Moral and Religious Education, as ProcessarMatriculasService's VerificaEMR tests it.</summary>
        Public Const IdDisciplinaEMR As Integer = 12

        ''' <summary>The enrolments of the class with a line in Moral and Religious Education (EMR).</summary>
        Public Function DaIdsMatriculaComEMR(pkTurma As Integer) As List(Of Integer)
            Return DB.Select("DISTINCT " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula").
                From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma).
                And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(IdDisciplinaEMR).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
                Select(Function(r) CInt(r("Fk_Matricula"))).ToList()
        End Function

    End Class
End Namespace
