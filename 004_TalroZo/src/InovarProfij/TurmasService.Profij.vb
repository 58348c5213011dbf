Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace InovarProfij
    Partial Public Class TurmasService

        ''' <summary>The classes (of any school year) whose curricular offers follow a course of the Profij level.</summary>
        Public Function DaListaDeTurmasNivelPRofij() As List(Of Integer)
            Using dt = DB.Select("DISTINCT " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " Fk_Turma") _
                    .From(OfertaCurricular.Schema) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                    .Where(Curso.Columns.Fk_NivelEnsino).IsEqualTo(CInt(EnsinoBasico.NivelEnsino.Profij)) _
                    .ExecuteDataSet().Tables(0)
                Return dt.Distinct("Fk_Turma")
            End Using
        End Function

    End Class
End Namespace
